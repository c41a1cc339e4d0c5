/*
 * Keeps Parameter objects in a private ArrayList and exposes them through ICollection plus typed
 * add, insert, remove and lookup members. Most members forward to the list, so index and capacity
 * errors are ArrayList's. Lookups and removals by name ignore case and skip nulls.
 */
using System.Collections;

namespace Independentsoft.Email.Mime
{
	public class ParameterCollection : ICollection
	{
		#region Member Variables

		private ArrayList list = new ArrayList();
		#endregion

		#region Constructors and Destructors

		public ParameterCollection()
		{
		}
		#endregion

		#region Methods

		public int Add(Parameter parameter)
		{
			return list.Add(parameter);
		}

		/// <summary>
		/// A null array throws before anything is added; null elements are stored as they are.
		/// </summary>
		public void Add(Parameter[] parameter)
		{
			for (int i = 0; i < parameter.Length; i++)
			{
				list.Add(parameter[i]);
			}
		}

		/// <summary>
		/// Stores the same Parameter references, so edits made through either collection show in
		/// both.
		/// </summary>
		public void Add(ParameterCollection collection)
		{
			for (int i = 0; i < collection.Count; i++)
			{
				list.Add(collection[i]);
			}
		}

		public void Insert(int index, Parameter parameter)
		{
			list.Insert(index, parameter);
		}

		public void Remove(Parameter parameter)
		{
			list.Remove(parameter);
		}

		/// <summary>
		/// Walks backwards so RemoveAt never shifts an unchecked entry, and removes every match:
		/// with names "A", "b", "a", Remove("a") leaves only "b". A null name removes nothing.
		/// </summary>
		public void Remove(string name)
		{
			if (name != null)
			{
				for (int i = list.Count - 1; i >= 0; i--)
				{
					Parameter parameter = (Parameter)list[i];

					if (parameter != null)
					{
						if (parameter.Name != null && parameter.Name.ToLower() == name.ToLower())
						{
							list.RemoveAt(i);
						}
					}
				}
			}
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

		public bool Contains(Parameter parameter)
		{
			return list.Contains(parameter);
		}

		public int IndexOf(Parameter parameter)
		{
			return list.IndexOf(parameter);
		}

		public IEnumerator GetEnumerator()
		{
			return list.GetEnumerator();
		}

		public void TrimToSize()
		{
			list.TrimToSize();
		}

		public void CopyTo(System.Array array, int index)
		{
			list.CopyTo(array, index);
		}

		public void CopyTo(Parameter[] array, int index)
		{
			((ICollection)list).CopyTo(array, index);
		}

		public Parameter[] ToArray()
		{
			return (Parameter[])list.ToArray(typeof(Parameter));
		}

		/// <summary>
		/// Always empty, not a listing of the parameters.
		/// </summary>
		public override string ToString()
		{
			return "";
		}
		#endregion

		#region Properties

		public Parameter this[int index]
		{
			get
			{
				return (Parameter)list[index];
			}

			set
			{
				list[index] = value;
			}
		}


		/// <summary>
		/// Returns the first case-insensitive name match; a null name or no match gives null rather
		/// than an exception.
		/// </summary>
		public Parameter this[string name]
		{
			get
			{
				if (name != null)
				{
					for (int i = 0; i < list.Count; i++)
					{
						Parameter parameter = (Parameter)list[i];

						if (parameter != null)
						{
							if (parameter.Name != null && parameter.Name.ToLower() == name.ToLower())
							{
								return parameter;
							}
						}
					}
				}
				return null;
			}
		}

		public int Count
		{
			get
			{
				return list.Count;
			}
		}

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

		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Locking on SyncRoot locks this collection; IsSynchronized reports that it does no
		/// locking itself.
		/// </summary>
		public object SyncRoot
		{
			get
			{
				return this;
			}
		}
		#endregion

	}
}
