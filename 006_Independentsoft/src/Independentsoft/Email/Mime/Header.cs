/*
 * Holds one MIME header as a name and raw value and renders it as "Name: value"; the
 * StandardHeader constructor gets its name from MimeValueConverter.
 */
namespace Independentsoft.Email.Mime
{
	public class Header
	{
		private string name;

		private string val;

		public Header()
		{
		}

		public Header(string name, string value)
		{
			this.name = name;
			val = value;
		}

		public Header(StandardHeader name, string value)
		{
			this.name = MimeValueConverter.GetHeaderName(name);
			val = value;
		}

		public override string ToString()
		{
			// A header with no name renders as empty text, while a null value still gives "Name:
			// ".
			if (name == null)
			{
				return "";
			}
			return name + ": " + val;
		}

		public string Name
		{
			get
			{
				return name;
			}
			set
			{
				name = value;
			}
		}

		public string Value
		{
			get
			{
				return val;
			}
			set
			{
				val = value;
			}
		}
	}
}
