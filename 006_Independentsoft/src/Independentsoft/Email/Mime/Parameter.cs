/*
 * Holds a name and value pair, both optional and unchecked, and turns it into text through
 * ToString.
 */
namespace Independentsoft.Email.Mime
{
	public class Parameter
	{
		#region Member Variables
		private string name;
		private string val;
		#endregion

		#region Constructors and Destructors

		public Parameter()
		{
		}

		public Parameter(string name)
		{
			this.name = name;
		}

		public Parameter(string name, string value)
		{
			this.name = name;
			this.val = value;
		}
		#endregion

		#region Methods

		/// <summary>
		/// Name "a" with value "b" gives "a: b"; a null value gives just the name; a null name
		/// gives an empty string even when a value is set.
		/// </summary>
		public override string ToString()
		{
		
			if (name != null)
			{
				if (val != null)
				{
					return name + ": " + val;
				}
				else
				{
					return name;
				}
			}
			return "";
		}

		#endregion

		#region Properties

		public string Name
		{
			get
			{
				return name;
			}

			set
			{
				this.name = value; 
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
				this.val = value;
			}
		}

		#endregion

	}
}
