// Stands in for DevExpress.Utils.Svg.SvgImage: the image a bar item's designer code reads from
// the form's resources (a resource entry of this type made from a string); it is not drawn.
using System;
using System.ComponentModel;
using System.Globalization;

namespace DevExpress.Utils.Svg
{
    [TypeConverter(typeof(SvgImageConverter))]
    public class SvgImage
    {
    }

    public class SvgImageConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            return value is string ? new SvgImage() : base.ConvertFrom(context, culture, value);
        }
    }
}
