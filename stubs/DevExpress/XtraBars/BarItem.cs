// Stands in for DevExpress.XtraBars.BarItem, BarButtonItem, BarStaticItem, ItemClickEventArgs
// and BarItemPaintStyle: each item is a Windows Forms ToolStripItem (a button raising ItemClick
// when clicked, a status label showing its caption).
using System;
using System.ComponentModel;
using System.Windows.Forms;
using DevExpress.Utils.Svg;

namespace DevExpress.XtraBars
{
    public enum BarItemPaintStyle
    {
        Standard,
        CaptionGlyph
    }

    public class BarItemImageOptions
    {
        public SvgImage SvgImage { get; set; }
    }

    public abstract class BarItem : Component
    {
        internal readonly ToolStripItem StripItem;

        protected BarItem(ToolStripItem stripItem)
        {
            StripItem = stripItem;
        }

        public string Caption
        {
            get { return StripItem.Text; }
            set { StripItem.Text = value; }
        }

        public int Id { get; set; }
        public string Name { get { return StripItem.Name; } set { StripItem.Name = value; } }
        public BarItemImageOptions ImageOptions { get; } = new BarItemImageOptions();
        public BarItemPaintStyle PaintStyle { get; set; }
    }

    public class BarButtonItem : BarItem
    {
        public event EventHandler<ItemClickEventArgs> ItemClick;

        public BarButtonItem() : base(new ToolStripButton())
        {
            StripItem.Click += (s, e) => ItemClick?.Invoke(this, new ItemClickEventArgs());
        }
    }

    public class BarStaticItem : BarItem
    {
        public BarStaticItem() : base(new ToolStripStatusLabel())
        {
        }
    }

    public class ItemClickEventArgs : EventArgs
    {
    }
}
