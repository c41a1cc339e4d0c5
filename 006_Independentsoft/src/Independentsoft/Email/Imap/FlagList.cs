/*
 * Splits a whitespace-separated flag string into separate flags, removing a leading backslash from
 * each one, and returns them as a fresh array.
 */
using System;
using System.Collections;

namespace Independentsoft.Email.Imap
{
	public class FlagList
	{
		private ArrayList list = new ArrayList();

		public FlagList(String flags)
		{
			// An empty separator array makes Split break on whitespace. Adjacent spaces give empty
			// entries, and those are kept.
			String[] rFlags = flags.Split(new Char[]{});

			for (int i = 0; i < rFlags.Length; i++)
			{
				if (rFlags[i].StartsWith("\\"))
				{
					list.Add(rFlags[i].Substring(1));
				}
				else
				{
					list.Add(rFlags[i]);
				}
			}
		}
		
		public String[] Flags
		{
			get
			{
				// Copies the flags into a new array, so a caller cannot change the stored list
				// through it.
				String[] flags = new String[this.list.Count];

				for (int i = 0; i < this.list.Count; i++)
				{
					flags[i] = (String)list[i];
				}
				return flags;
			} 
		}
	}
}
