using System;

namespace Independentsoft.Email.Pop3
{
    /// <summary>Mailbox size information returned by POP3 server.</summary>
    /// <remarks>
    /// <para>Initializes a new mailbox info instance.</para>
    /// </remarks>
    public class MailboxInfo
    {
        /// <summary>
        /// Both fields stay at their defaults of zero when the parameterless constructor is used,
        /// and no setter exists to change them afterwards.
        /// </summary>
        private int count;
        private long size;

        /// <summary>Initializes a new mailbox info instance.</summary>
        public MailboxInfo()
        {
        }

        /// <summary>Initializes a new mailbox info instance.</summary>
        /// <param name="count">A count of messages in the mailbox.</param>
        /// <param name="size">A size of all messages, in bytes.</param>
        public MailboxInfo(int count, long size)
        {
            // Values are stored as given, with no check for negative counts or sizes.
            this.count = count;
            this.size = size;
        }

        /// <summary>A count of messages in the mailbox.</summary>
        public int Count
        {
            get { return count; }
        }

        /// <summary>A size of all messages, in bytes.</summary>
        public long Size
        {
            get { return size; }
        }

        /// <summary>A string that represents the current mailbox info.</summary>
        ///<returns> A string that represents the current mailbox info.</returns>
        public override string ToString()
        {
            // Output spans two lines; for 3 messages totalling 1024 bytes it reads "Count=3", a
            // newline, then "Size=1024".
            return "Count=" + count + Environment.NewLine + "Size=" + size;
        }
    }
}
