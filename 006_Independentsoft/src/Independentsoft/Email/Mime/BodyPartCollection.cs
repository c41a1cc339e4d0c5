using System;
using System.Collections;

namespace Independentsoft.Email.Mime
{
	/// <summary>
	/// A collection that stores BodyPart objects.
	/// </summary>
	public class BodyPartCollection : ICollection
	{
		/// <summary>
		/// Backing store for the parts in insertion order; it is untyped, so nothing stops a null
		/// entry and the indexer casts on every read.
		/// </summary>
		private ArrayList list = new ArrayList();

		/// <summary>
		/// Initializes a new instance of the BodyPartCollection class.
		/// </summary>
		public BodyPartCollection()
		{
		}

		/// <summary>
		/// Adds an attachment to the end of the BodyPartCollection.
		/// </summary>
		/// <param name="attachment">The attachemnt to be added to the end of the BodyPartCollection.</param>
		public int Add(Attachment attachment)
		{
			// Wraps the attachment in a new BodyPart, so a later Contains or Remove with the same
			// attachment will not find this wrapper.
			return this.Add(new BodyPart(attachment));
		}

		/// <summary>
		/// Adds a body part to the end of the BodyPartCollection.
		/// </summary>
		/// <param name="bodyPart">The body part to be added to the end of the BodyPartCollection.</param>
		public int Add(BodyPart bodyPart)
		{
			// Returns the zero-based position the part was stored at, which is always the count
			// before the call.
			return list.Add(bodyPart);
		}

		/// <summary>
		/// Adds the elements of an array to the end of BodyPartCollection.
		/// </summary>
		/// <param name="bodyPart">An array of body parts. The array itself cannot be null, but it can contain elements that are null.</param>
		public void Add(BodyPart[] bodyPart)
		{
			// A null array throws here before anything is added; null elements are stored as they
			// are.
			for (int i = 0; i < bodyPart.Length; i++)
			{
				list.Add(bodyPart[i]);
			}
		}

		/// <summary>
		/// Adds the elements range to the end of BodyPartCollection.
		/// </summary>
		/// <param name="collection">The collection which elements should be added to the end of BodyPartCollection collection.</param>
		public void Add(BodyPartCollection collection)
		{
			// The count is read once, so passing this same collection copies the parts present at
			// the start once.
			int count = collection.Count;
			for (int i = 0; i < count; i++)
			{
				list.Add(collection[i]);
			}
		}

		/// <summary>
		/// Inserts an body part into BodyPartCollection at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index at which the body part should be inserted.</param>
		/// <param name="bodyPart">The body part to be inserted.</param>
		public void Insert(int index, BodyPart bodyPart)
		{
			// An index equal to Count appends; anything outside zero to Count throws
			// ArgumentOutOfRangeException.
			list.Insert(index, bodyPart);
		}

		/// <summary>
		/// Removes the first occurance of a specific BodyPart from the BodyPartCollection.
		/// </summary>
		/// <param name="bodyPart">The body part to be removed from the BodyPartCollection.</param>
		public void Remove(BodyPart bodyPart)
		{
			// Matches by Equals and removes only the first match; a part not in the list is
			// ignored without error.
			list.Remove(bodyPart);
		}

		/// <summary>
		/// Removes the body part at the specified index of the BodyPartCollection.
		/// </summary>
		/// <param name="index">The zero-based index of the body part to remove.</param>
		public void RemoveAt(int index)
		{
			list.RemoveAt(index);
		}

		/// <summary>
		/// Removes a range of body parts from the BodyPartCollection.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range of body parts to remove.</param>
		/// <param name="count">The number of body parts to remove.</param>
		public void RemoveRange(int index, int count)
		{
			// Later parts move down by count, so indexes held from before the call are no longer
			// valid.
			list.RemoveRange(index, count);
		}

		/// <summary>
		/// Removes all elements from the BodyPartCollection.
		/// </summary>
		public void Clear()
		{
			list.Clear();
		}

		/// <summary>
		/// Determines whether an element is in the BodyPartCollection.
		/// </summary>
		/// <param name="bodyPart">The body part to locate in the BodyPartCollection. The value can be null.</param>
		/// <return> true if item is found in the BodyPartCollection; otherwise, false.</return>
		public bool Contains(BodyPart bodyPart)
		{
			return list.Contains(bodyPart);
		}

		/// <summary>
		/// Determines the index of a specific item in the BodyPartCollection.
		/// </summary>
		/// <param name="bodyPart">The body part to locate in the BodyPartCollection.</param>
		/// <return>The index of value if found in the list; otherwise, -1.</return>
		public int IndexOf(BodyPart bodyPart)
		{
			return list.IndexOf(bodyPart);
		}

		/// <summary>
		/// Returns an enumerator for the entire BodyPartCollection.
		/// </summary>
		/// <returns>An IEnumerator for the entire BodyPartCollection.</returns>
		public IEnumerator GetEnumerator()
		{
			// The enumerator fails on its next step if the list is changed while it is in use.
			return list.GetEnumerator();
		}

		/// <summary>
		/// Sets the capacity to the actual number of elements in the BodyPartCollection.
		/// </summary>
		public void TrimToSize()
		{
			list.TrimToSize();
		}

		/// <summary>
		/// Copies the entire BodyPartCollection to a compatible one-dimensional Array, starting at the beginning of the target array.
		/// </summary>
		/// <param name="array">The one-dimensional Array that is the destination of the elements copied from BodyPartCollection. The Array must have zero-based indexing.</param>
		public void CopyTo(Array array, int index)
		{		
			// Throws if the array is too small for Count items starting at index, or if an element
			// cannot be stored in its type.
			list.CopyTo(array, index);
		}

		/// <summary>
		/// Copies the entire BodyPartCollection to a compatible one-dimensional BodyPart[], starting at the beginning of the target array.
		/// </summary>
		/// <param name="array">The one-dimensional BodyPart that is the destination of the elements copied from BodyPartCollection. The array must have zero-based indexing.</param>
		public void CopyTo(BodyPart[] array, int index)
		{
			this.CopyTo((Array)array, index);
		}

		/// <summary>
		/// Copies the elements of the BodyPartCollection to a new array.
		/// </summary>
		/// <returns>An array containing copies of the elements of the BodyPartCollection.</returns>
		public BodyPart[] ToArray()
		{	
			// The new array holds the same part references, not copies of the parts.
			return (BodyPart[])list.ToArray(typeof(BodyPart));		
		}

		/// <summary>
		/// Returns a String that represents the current BodyPartCollection.
		/// </summary>
		/// <returns>A string that represents the current BodyPartCollection.</returns>
		public override string ToString()
		{		
			return "{BodyPartCollection}";		
		}

		/// <summary>
		/// Gets or sets the BodyPart at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index of the element to get or set.</param>
		/// <returns>The BodyPart at the specified index.</returns>
		public BodyPart this[int index] 
		{		
			get
			{
				// Fails with InvalidCastException if a non-BodyPart was placed in the list through
				// the untyped CopyTo route.
				return (BodyPart)list[index]; 
			}		
			set
			{
				list[index] = value; 
			}		
		}

		/// <summary>
		/// Gets the number of elements actually contained in the BodyPartCollection.
		/// </summary>
		public int Count 
		{
			get
			{
				return list.Count;
			}
		}

		/// <summary>
		/// Gets or sets the number of elements that the BodyPartCollection can contain.
		/// </summary>
		public int Capacity 
		{
			get
			{
				return list.Capacity;
			}
			set
			{		
				// Setting a value lower than Count throws ArgumentOutOfRangeException.
				list.Capacity = value;		
			}			
		}

		/// <summary>
		/// Get a value that indicates whether access to the BodyPartCollection is synchronized (thread-safe).
		/// </summary>
		public bool IsSynchronized 
		{		
			get
			{
				return false;
			}		
		}

		/// <summary>
		/// Get an object that can be used to synchronize access to the BodyPartCollection.
		/// </summary>
		public object SyncRoot 
		{		
			get
			{
				// Locking on the collection itself means any outside code holding a reference to
				// it shares this lock.
				return this;
			}		
		}
	}
}
