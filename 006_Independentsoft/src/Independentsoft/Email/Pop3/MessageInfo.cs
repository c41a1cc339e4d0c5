using System;

namespace Independentsoft.Email.Pop3
{
    /// <summary>Message size information returned by POP3 server.</summary>
    /// <remarks>
    /// <para>Initializes a new message info instance.</para>
    /// </remarks>
    public class MessageInfo
    {
        /// <summary>
        /// Only one of size or uniqueID is filled by each constructor, so the other keeps its
        /// default: zero for size, null for uniqueID.
        /// </summary>
        private int index;
        private long size;
        private string uniqueID;

        /// <summary>Initializes a new message info instance.</summary>
        public MessageInfo()
        {
        }

        /// <summary>Initializes a new message info instance.</summary>
        /// <param name="index">A message number in the mailbox.</param>
        /// <param name="size">A message size in bytes.</param>
        public MessageInfo(int index, long size)
        {
            this.index = index;
            this.size = size;
        }

        /// <summary>A string that represents the current message info.</summary>
        ///<returns> A string that represents the current message info.</returns>
        public override string ToString()
        {
            // A null uniqueID is concatenated as empty text, so a size-only instance ends in
            // "UniqueID=" with nothing after it.
            return "Index=" + index + Environment.NewLine + "Size=" + size + Environment.NewLine + "UniqueID=" + uniqueID;
        }

        /// <summary>Initializes a new message info instance.</summary>
        /// <param name="index">A message number in the mailbox.</param>
        /// <param name="uniqueID">A message unique ID.</param>
        public MessageInfo(int index, string uniqueID)
        {
            // Size is left at zero here, so a zero Size cannot be told apart from one that was
            // never reported.
            this.index = index;
            this.uniqueID = uniqueID;
        }

        /// <summary>A message number in the mailbox.</summary>
        public int Index
        {
            get { return index; }
        }

        /// <summary>A message size in bytes.</summary>
        public long Size
        {
            get { return size; }
        }

        /// <summary>A message unique ID.</summary>
        public string UniqueID
        {
            // Returns null when the instance was built from an index and size.
            get { return uniqueID; }
        }
    }
}
