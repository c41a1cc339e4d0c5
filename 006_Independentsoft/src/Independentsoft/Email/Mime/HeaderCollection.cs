/*
 * Keeps an ordered list of Header objects that may contain duplicates and nulls, and finds entries
 * by position, by name or by StandardHeader. Name lookups and removals compare names
 * case-insensitively. The StandardHeader overloads first turn the value into its text name through
 * MimeValueConverter. Reading by name returns the first match, whereas removing by name drops
 * every match.
 */
using System;
using System.Collections;

namespace Independentsoft.Email.Mime
{
	public class HeaderCollection : ICollection, IEnumerable
	{
		private ArrayList list = new ArrayList();

		public Header this[int index]
		{
			get
			{
				return (Header)list[index];
			}
			set
			{
				list[index] = value;
			}
		}

		public Header this[StandardHeader name]
		{
			get
			{
				string text = MimeValueConverter.GetHeaderName(name);
				return this[text];
			}
		}

		public Header this[string name]
		{
			get
			{
				// A null name matches nothing rather than throwing.
				if (name == null)
				{
					return null;
				}
				for (int i = 0; i < list.Count; i++)
				{
					Header header = (Header)list[i];
					// Both sides are lowercased, so "content-type" finds a header named
					// "Content-Type"; when a name repeats, such as several Received headers, only
					// the earliest one is returned.
					if (header != null && header.Name != null && header.Name.ToLower() == name.ToLower())
					{
						return header;
					}
				}
				return null;
			}
		}

		public int Count => list.Count;

		public int Capacity
		{
			get
			{
				return list.Capacity;
			}
			set
			{
				list.Capacity = value;
			}
		}

		public bool IsSynchronized => false;

		public object SyncRoot => this;

		public HeaderCollection()
		{
		}

		public int Add(Header header)
		{
			return list.Add(header);
		}

		public void Add(Header[] header)
		{
			for (int i = 0; i < header.Length; i++)
			{
				list.Add(header[i]);
			}
		}

		public void Add(HeaderCollection collection)
		{
			for (int i = 0; i < collection.Count; i++)
			{
				list.Add(collection[i]);
			}
		}

		public void Insert(int index, Header header)
		{
			list.Insert(index, header);
		}

		public void Remove(StandardHeader standardHeader)
		{
			string text = MimeValueConverter.GetHeaderName(standardHeader);
			Remove(text);
		}

		public void Remove(string name)
		{
			if (name == null)
			{
				return;
			}
			// Walks backwards so that RemoveAt does not shift entries still to be checked; a
			// forward loop would skip the header right after each removed one.
			for (int i = list.Count - 1; i >= 0; i--)
			{
				Header header = (Header)list[i];
				if (header != null && header.Name != null && header.Name.ToLower() == name.ToLower())
				{
					list.RemoveAt(i);
				}
			}
		}

		public void Remove(Header header)
		{
			list.Remove(header);
		}

		public void RemoveAt(int index)
		{
			list.RemoveAt(index);
		}

		public void RemoveRange(int index, int count)
		{
			list.RemoveRange(index, count);
		}

		public void Clear()
		{
			list.Clear();
		}

		public bool Contains(Header header)
		{
			return list.Contains(header);
		}

		public int IndexOf(Header header)
		{
			return list.IndexOf(header);
		}

		public IEnumerator GetEnumerator()
		{
			return list.GetEnumerator();
		}

		public void TrimToSize()
		{
			list.TrimToSize();
		}

		public void CopyTo(Array array, int index)
		{
			list.CopyTo(array, index);
		}

		/// <summary>
		/// Delegates through the ICollection interface, which reaches the CopyTo(Array, int)
		/// overload above.
		/// </summary>
		public void CopyTo(Header[] array, int index)
		{
			((ICollection)this).CopyTo(array, index);
		}

		public Header[] ToArray()
		{
			return (Header[])list.ToArray(typeof(Header));
		}

		public override string ToString()
		{
			return "";
		}
	}
}
