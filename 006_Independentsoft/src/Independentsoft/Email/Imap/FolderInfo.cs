/*
 * Carries one folder's message counts, flag arrays, first-unseen position, UID values and
 * read-only state. Code in this assembly sets these through internal fields, and public getters
 * expose them. The two flag arrays stay null until they are assigned.
 */
using System;

namespace Independentsoft.Email.Imap
{
	public class FolderInfo
	{
		internal int MessageCountValue;
		internal int RecentCountValue;
		internal String[] FlagsArray;
		internal String[] PermanentFlagsArray;
		/// <summary>
		/// These three start at -1, so a value that was never set can be told apart from a real
		/// zero.
		/// </summary>
		internal int FirstUnseenIndex = -1;
		internal int NextUidValue = -1;
		/// <summary>
		/// A long can hold any unsigned 32-bit value without wrapping to a negative number.
		/// </summary>
		internal long ValidityUidValue = -1;
		internal Boolean ReadOnlyFlag;

		public FolderInfo()
		{
		}

		public int MessageCount
		{
			get { return this.MessageCountValue; }
		}

		public int RecentCount
		{
			get { return this.RecentCountValue; }
		}

		public String[] Flags
		{
			get { return this.FlagsArray; }
		}

		public String[] PermanentFlags
		{
			get { return this.PermanentFlagsArray; }
		}

		public int FirstUnseenMessage
		{
			get { return this.FirstUnseenIndex; }
		}

		public int NextUID
		{
			get { return this.NextUidValue; }
		}

		public long ValidityUID
		{
			get { return this.ValidityUidValue; }
		}

		public Boolean IsReadOnly
		{
			get { return this.ReadOnlyFlag; }
		}
	}
}
