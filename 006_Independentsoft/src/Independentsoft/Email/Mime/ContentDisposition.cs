using System;

namespace Independentsoft.Email.Mime
{
	/// <summary>
	/// Describes presentation information.
	/// </summary>
	public class ContentDisposition
	{
		/// <summary>
		/// With no type given, the disposition is inline.
		/// </summary>
		private ContentDispositionType type = ContentDispositionType.Inline;
		private ParameterCollection parameters = new ParameterCollection();

		/// <summary>
		/// Initializes a new instance of the ContentDisposition class.
		/// </summary>
		public ContentDisposition()
		{
		}

		/// <summary>
		/// Initializes a new instance of the ContentDisposition class.
		/// </summary>
		/// <param name="type">The content disposition type.</param>
		public ContentDisposition(ContentDispositionType type)
		{
			this.type = type;
		}

		/// <summary>
		/// Initializes a new instance of the ContentDisposition class.
		/// </summary>
		/// <param name="contentDisposition">Content Disposition.</param>
		public ContentDisposition(string contentDisposition)
		{
			this.ParseContentDisposition(contentDisposition);
		}

		/// <summary>
		/// Splits on semicolons, rejoins pieces a quoted value split, then reads the type from the
		/// first piece and name=value pairs from the rest.
		/// </summary>
		private void ParseContentDisposition(string contentDisposition)
		{		
			if (contentDisposition != null) 
			{
				string[] contentDispositionArray = contentDisposition.Split(new char[] {';'});
				int index; 
				int start;
				int end;
				
				for (int j = 0; j < contentDispositionArray.Length - 1; j++)
				{
					// A piece holding one opening quote and no closing quote, followed by a piece
					// whose quote is not at position zero and is its only one, is taken as a
					// single value cut at a semicolon.
					index = contentDispositionArray[j].IndexOf(EmailConst.Quotation);
				
					if(index > -1)
					{
						start = contentDispositionArray[j].IndexOf(EmailConst.Quotation, index + 1);
						end = contentDispositionArray[j + 1].IndexOf(EmailConst.Quotation);

						if(end > -1)
						{
							int close = contentDispositionArray[j + 1].IndexOf(EmailConst.Quotation, end + 1);

							// Example: the pieces ` filename="a` and `b.txt"` become `
							// filename="a;b.txt"` and an empty piece, which the second loop skips.
							if(index > 0 && start == -1 && end > 0 && close == -1)
							{
								contentDispositionArray[j] = contentDispositionArray[j] + ";" + contentDispositionArray[j + 1];
								// The cleared piece stays in the array so indexes do not shift
								// during the loop.
								contentDispositionArray[j + 1] = "";
							}
						}
					}
				}
				
				if(contentDispositionArray.Length > 0)
				{
					type = MimeValueConverter.ParseContentDispositionType(contentDispositionArray[0]);				
				}

				// Starts at one because the first piece is the type; pieces without an equals sign
				// are dropped.
				for(int j = 1; j< contentDispositionArray.Length; j++)
				{
					contentDispositionArray[j] = contentDispositionArray[j].Trim();
				
					if(contentDispositionArray[j].Length > 0)
					{
						string paramName = null;
						string paramValue = null;
					
						index = contentDispositionArray[j].IndexOf(EmailConst.Sign);
                	
						if(index > -1)
						{
							paramName = contentDispositionArray[j].Substring(0 , index);
							paramValue = contentDispositionArray[j].Substring(index + 1);
						
                        	// Strips only outer quotes and spaces, so a quote inside the value is
                        	// kept.
                        	paramValue = paramValue.Trim('"', ' ');
						
							paramName = paramName.Trim();
							Parameter lastParameter = new Parameter(paramName, paramValue);
							parameters.Add(lastParameter);                        
						}
					}
				}
			}		
		}

		/// <summary>
		/// Returns a content disposition string.
		/// </summary>
		/// <returns>A content disposition string.</returns>
		public override string ToString()
		{
			// Reused buffer: each parameter appends "; name=value" to the text built so far.
			string[] content = new string[5];
			string typeString = MimeValueConverter.FormatContentDispositionType(type);

			if (this.parameters != null) 
			{
				for (int i = 0; i < parameters.Count; i++)
				{
					// Parameters with a null name or value are left out of the output.
					if (parameters[i].Name != null && parameters[i].Value != null)
					{
						content[0] = typeString;
						content[1] = EmailConst.SemiColon + EmailConst.Space;
						content[2] = parameters[i].Name;
						content[3] = EmailConst.Sign;
						// A value holding a space or a separator is quoted, so it reads back whole.
						string value = parameters[i].Value;
						content[4] = value.IndexOfAny(" ()<>@,;:\\\"/[]?=".ToCharArray()) > -1 ? EmailConst.Quotation + value + EmailConst.Quotation : value;

                        typeString = string.Concat(content);
					}
				}
			}

			return typeString;
		}
		
		/// <summary>
		/// Gets or sets the content disposition type.
		/// </summary>
		public ContentDispositionType Type
		{
			get
			{
				return type;
			}
			set
			{
				type = value;
			}
		}

		/// <summary>
		/// Gets the content disposition parameter collection.
		/// </summary>
		public ParameterCollection Parameters
		{
			get
			{
				return parameters;
			}
		}
	}
}
