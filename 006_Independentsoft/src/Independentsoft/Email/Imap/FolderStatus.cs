/*
 * Holds the message, recent and unseen counts and the UID values that describe one folder's
 * status, exposed read-only.
 */
namespace Independentsoft.Email.Imap
{
	public class FolderStatus
	{
		internal int MessageCountValue;
		internal int RecentCountValue;
		internal int UnseenCountValue;
		/// <summary>
		/// The UID values start at -1 to mark them as unset, while the counts start at 0.
		/// </summary>
		internal int NextUidValue = -1;
		internal long ValidityUidValue = -1;

		public FolderStatus()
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

		public int NextUID
		{
			get { return this.NextUidValue; }
		}

		public long ValidityUID
		{
			get { return this.ValidityUidValue; }
		}

		public int UnseenCount
		{
			get { return this.UnseenCountValue; }
		}
	}
}
