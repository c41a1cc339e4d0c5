/*
 * Declares a body structure type that holds no data and has only an empty constructor.
 */
using Independentsoft.Email.Mime;

namespace Independentsoft.Email.Imap
{
	public class BodyStructure
	{
		public BodyStructure()
		{

		}
	}
}
