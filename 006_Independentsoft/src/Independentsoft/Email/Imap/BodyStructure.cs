using Independentsoft.Email.Mime;
using Independentsoft.Email.Mime.Header;

namespace Independentsoft.Email.Imap
{
	/// <summary>
	/// Empty placeholder type with no state; an instance carries no body data.
	/// </summary>
	public class BodyStructure
	{
		public BodyStructure()
		{

		}
	}
}
