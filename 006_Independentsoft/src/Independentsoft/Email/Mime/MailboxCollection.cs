namespace Independentsoft.Email.Mime
{
    /// <summary>
    /// The MailboxCollection class represents a collection of the Mailbox objects.
    /// </summary>
    public class MailboxCollection : System.Collections.ICollection
    {
        private System.Collections.ArrayList list = new System.Collections.ArrayList();

        /// <summary>
        /// Initializes a new instance of the MailboxCollection class without parameters.
        /// </summary>
        public MailboxCollection()
        {

        }

        /// <summary>
        /// Adds an Mailbox object to the MailboxCollection and returns the index at which it has been added.
        /// </summary>
        /// <param name="mailbox">The Mailbox object.</param>
        /// <returns>Returns the index at which the Mailbox has been added.</returns>
        public int Add(Mailbox mailbox)
        {
            return list.Add(mailbox);
        }

        /// <summary>
        /// Adds an array of Mailbox objects to the MailboxCollection.
        /// </summary>
        /// <param name="mailbox">The array of Mailbox objects.</param>
        public void Add(Mailbox[] mailbox)
        {
            // A null array throws before anything is added. Null elements inside the array are
            // added as they are.
            for (int i = 0; i < mailbox.Length; i++)
            {
                list.Add(mailbox[i]);
            }
        }

        /// <summary>
        /// Adds a MailboxCollection object to the MailboxCollection.
        /// </summary>
        /// <param name="collection">The MailboxCollection object.</param>
        public void Add(MailboxCollection collection)
        {
            // Items are read through the indexer and appended in the source's order, so relative
            // order is kept.
            for (int i = 0; i < collection.Count; i++)
            {
                list.Add(collection[i]);
            }
        }

        /// <summary>
        /// Inserts a Mailbox object to the MailboxCollection at the specified index.
        /// </summary>
        /// <param name="index">The index.</param>
        /// <param name="mailbox">The Mailbox object.</param>
        public void Insert(int index, Mailbox mailbox)
        {
            // An index equal to Count appends to the end. A negative index or one above Count
            // throws ArgumentOutOfRangeException.
            list.Insert(index, mailbox);
        }

        /// <summary>
        /// Removes a Mailbox object from the MailboxCollection.
        /// </summary>
        /// <param name="mailbox">The Mailbox object.</param>
        public void Remove(Mailbox mailbox)
        {
            // Removes only the first match, found through Equals. If no item matches, nothing
            // changes and no exception is raised.
            list.Remove(mailbox);
        }

        /// <summary>
        /// Removes the Mailbox from the MailboxCollection at the specified index.
        /// </summary>
        /// <param name="index">The index.</param>
        public void RemoveAt(int index)
        {
            list.RemoveAt(index);
        }

        /// <summary>
        /// Removes a range of Mailbox objects from the MailboxCollection.
        /// </summary>
        /// <param name="index">The index.</param>
        /// <param name="count">The count.</param>
        public void RemoveRange(int index, int count)
        {
            // The whole range must lie inside the list. For example, index 2 with count 3 requires
            // at least 5 items.
            list.RemoveRange(index, count);
        }

        /// <summary>
        /// Removes all Mailbox objects from the MailboxCollection.
        /// </summary>
        public void Clear()
        {
            list.Clear();
        }

        /// <summary>
        /// Determines if the MailboxCollection contains a specified Mailbox.
        /// </summary>
        /// <param name="mailbox">The Mailbox object.</param>
        /// <returns>Returns true if the MailboxCollection contains a specified Mailbox.</returns>
        public bool Contains(Mailbox mailbox)
        {
            // Matching uses Equals, so the result depends on how Mailbox defines equality, not
            // only on reference identity.
            return list.Contains(mailbox);
        }

        /// <summary>
        /// Returns the index of the specified Mailbox object. Returns -1 if the Mailbox is not found.
        /// </summary>
        /// <param name="mailbox">The Mailbox object.</param>
        /// <returns>Returns the index of the specified Mailbox object.</returns>
        public int IndexOf(Mailbox mailbox)
        {
            // Finds the first match by Equals. For a list holding A, B, A, searching for A gives
            // 0.
            return list.IndexOf(mailbox);
        }

        /// <summary>
        /// Returns an enumerator that iterates through the collection.
        /// </summary>
        /// <returns>Returns an enumerator to use to iterate over the collection.</returns>
        public System.Collections.IEnumerator GetEnumerator()
        {
            return list.GetEnumerator();
        }

        /// <summary>
        /// Sets the capacity to the actual number of elements in the MailboxCollection, if that number is less than 90 percent of current capacity.
        /// </summary>
        public void TrimToSize()
        {
            list.TrimToSize();
        }

        /// <summary>
        /// Copies the entire MailboxCollection to a compatible one-dimensional Array, starting at the specified index of the target array.
        /// </summary>
        /// <param name="array">The array.</param>
        /// <param name="index">The index.</param>
        public void CopyTo(System.Array array, int index)
        {
            list.CopyTo(array, index);
        }

        /// <summary>
        /// Copies the entire MailboxCollection to a compatible one-dimensional typed Array, starting at the specified index of the target array.
        /// </summary>
        /// <param name="array">The array.</param>
        /// <param name="index">The index.</param>
        public void CopyTo(Mailbox[] array, int index)
        {
            // Casting to System.Array routes the typed overload through the untyped one, so both
            // share the same bounds checks: the target must have room for Count elements from
            // index onward.
            CopyTo((System.Array)array, index);
        }

        /// <summary>
        /// Converts this MailboxCollection to Mailbox array.
        /// </summary>
        /// <returns>Returns Mailbox array.</returns>
        public Mailbox[] ToArray()
        {
            // The typed overload of ArrayList.ToArray builds a real Mailbox[] rather than an
            // object[], so the cast succeeds; an empty collection gives an empty array.
            return (Mailbox[])list.ToArray(typeof(Mailbox));
        }

        /// <summary>
        /// Converts the value of this MailboxCollection instance to its equivalent string representation.
        /// </summary>
        /// <returns>Returns the string representation of the value of this MailboxCollection instance.</returns>
        public override string ToString()
        {
            return "";
        }

        /// <summary>
        /// Gets or sets the element at the specified index.
        /// </summary>
        public Mailbox this[int index]
        {
            // Every path that stores into the list takes a Mailbox, so this cast only ever sees
            // Mailbox instances or null.
            get { return (Mailbox)list[index]; }
            set { list[index] = value; }
        }

        /// <summary>
        /// Gets the number of Mailbox object contained in the MailboxCollection.
        /// </summary>
        public int Count
        {
            get { return list.Count; }
        }

        /// <summary>
        /// Gets or sets the number of elements that the MailboxCollection can contain.
        /// </summary>
        public int Capacity
        {
            get
            {
                return list.Capacity;
            }
            set
            {
                // ArrayList throws ArgumentOutOfRangeException if the new capacity is below Count,
                // so capacity can never drop below the current number of items.
                list.Capacity = value;
            }
        }

        /// <summary>
        ///  Gets a value indicating whether access to the MailboxCollection is synchronized (thread safe).
        /// </summary>
        public bool IsSynchronized
        {
            get { return false; }
        }

        /// <summary>
        ///  Gets an object that can be used to synchronize access to the MailboxCollection.
        /// </summary>
        public object SyncRoot
        {
            // The collection itself serves as the lock object. Callers that need thread safety
            // must lock on it themselves, since IsSynchronized reports false.
            get { return this; }
        }
    }
}
