using System;
using System.Collections;


namespace Independentsoft.Email.Mime
{
	/// <summary>
	/// The content type describes a content as specific media types.
	/// </summary>
	public class ContentType
	{
		private string type;
		private string subType;
		private ParameterCollection parameters = new ParameterCollection();

		/// <summary>
		/// Initializes a new instance of the ContentType class.
		/// </summary>
		public ContentType()
		{
		}

		/// <summary>
		/// Initializes a new instance of the ContentType class.
		/// </summary>
		/// <param name="type">The content type.</param>
		/// <param name="subtype">The content subtype.</param>
		public ContentType(string type, string subtype)
		{
			this.type = type;
			this.subType = subtype;		
		}

		/// <summary>
		/// Initializes a new instance of the ContentType class.
		/// </summary>
		/// <param name="type">The content type.</param>
		/// <param name="subtype">The content subtype.</param>
		/// <param name="charset">The character set.</param>
		public ContentType(string type, string subtype, string charset) : this(type , subtype)
		{
			CharSet = charset;
		}

		/// <summary>
		/// Initializes a new instance of the ContentType class.
		/// </summary>
		/// <param name="contentType">Content type.</param>
		public ContentType(string contentType)
		{
			ParseContentType(contentType);
		}

		/// <summary>
		/// The part before the first unquoted semicolon is "type/subtype"; a value with more than
		/// one slash sets neither field.
		/// </summary>
		private void ParseContentType(string contentType)
		{
			if (contentType != null)
			{
				string[] typeSplitted = SplitContentType(contentType);
                
				
				if (typeSplitted.Length > 0)
				{
					typeSplitted[0] = typeSplitted[0].Trim();		

					string[] parameter = typeSplitted[0].Split('/');
						
					if (parameter.Length == 1)
					{
						type = parameter[0];					
					}								
					else if (parameter.Length == 2)
					{
						type = parameter[0];						
						subType = parameter[1];
					}
               
					for (int k = 1; k < typeSplitted.Length; k++)
					{
						typeSplitted[k] = typeSplitted[k].Trim();

						if (typeSplitted[k].Length > 0)
						{
							string paramName = null;
							string paramValue = null;
							
							int index = typeSplitted[k].IndexOf(EmailConst.Sign);
                    
							if (index > -1)
							{
								paramName = typeSplitted[k].Substring(0 , index);
								paramValue = typeSplitted[k].Substring(index + 1);

								// Strips outer quotes and spaces, for example ` charset="utf-8"`
								// gives the value utf-8.
								paramValue = paramValue.Trim('"', ' ');
								
								paramName = paramName.Trim();
                                Parameter lastParameter = new Parameter(paramName, paramValue);							
								parameters.Add(lastParameter);
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Splits on semicolons, skipping those that fall between the first pair of quotes in the
		/// remaining text.
		/// </summary>
		private string[] SplitContentType(string contentType)
		{
			int index = 0;

			ArrayList array = new ArrayList();

			index = contentType.IndexOf(EmailConst.SemiColon);

			while(index >-1)
			{
				// Only the first quote pair of the remaining text is looked at, so a semicolon
				// inside a later quoted value still splits it.
				int openQuote = contentType.IndexOf(EmailConst.Quotation);
				int closeQuote = contentType.IndexOf(EmailConst.Quotation, openQuote + 1);
					
				// When no quote exists, openQuote is -1 and closeQuote is the first quote or -1, so the
				// test fails and the semicolon splits.
				if(openQuote < index && index < closeQuote)
				{
					index = contentType.IndexOf(EmailConst.SemiColon, closeQuote + 1);
				}
				else
				{
					string parameter = contentType.Substring(0 , index);
					contentType = contentType.Substring(index + 1);
						
					array.Add(parameter);

					index = contentType.IndexOf(EmailConst.SemiColon);
				}
			}

			// The tail after the last split is always added, so the result has at least one
			// element, even for an empty input.
			array.Add(contentType);

			string[] result = new string[array.Count];

			if (result.Length > 0)
			{
				for (int i = 0; i < array.Count; i++)
				{
					result[i] = (string)array[i];
				}
			}
		
			return result;		
		}

		/// <summary>
		/// Returns a content type string.
		/// </summary>
		/// <returns>A content type string.</returns>
		public override string ToString()
		{
			// Without both type and subtype the result is empty and parameters are not written.
			if (type == null || subType == null)
			{
				return "";
			}

			string content = type + EmailConst.Slash + subType;
			
            string[] contentArray = new string[5];

			if (this.parameters != null) 
			{
				for (int i = 0;i < parameters.Count; i++)
				{
					if (parameters[i].Name != null && parameters[i].Value != null)
					{					
						contentArray[0] = content;
						contentArray[1] = EmailConst.SemiColon + EmailConst.Space;
						contentArray[2] = parameters[i].Name;
						contentArray[3] = EmailConst.Sign;
						// A value holding a space or a separator is quoted, so it reads back whole.
						string value = parameters[i].Value;
						contentArray[4] = value.IndexOfAny(" ()<>@,;:\\\"/[]?=".ToCharArray()) > -1 ? EmailConst.Quotation + value + EmailConst.Quotation : value;

                        content = string.Concat(contentArray);
					}
				}
			}
			
			return content;
		}

		/// <summary>
		/// Gets or sets the content type.
		/// </summary>
		public string Type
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
		/// Gets or sets the content subtype.
		/// </summary>
		public string SubType
		{
			get
			{
				return subType;
			}
			set
			{
				subType = value;
			}
		}
		
		/// <summary>
		/// Gets or sets the character set.
		/// </summary>
		public string CharSet
		{
			get
			{
				Parameter parameter = parameters[EmailConst.Charset];

				if(parameter != null)
				{
					return parameter.Value;  
				}
				else
				{
					return null;
				}
			}
			set
			{
				if(value == null)
				{
					// A null value only removes the parameter, so CharSet then returns null.
					this.parameters.Remove(EmailConst.Charset);
					return;
				}
				
				// Removes any earlier charset first so the header holds one; the new one is
				// appended at the end of the parameter list.
				this.parameters.Remove(EmailConst.Charset);
				Parameter parameter = new Parameter(EmailConst.Charset, value);
				this.parameters.Add(parameter);
			}
		}

		/// <summary>
		/// Gets a parameter collection.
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
