// Stand-in for VBA.Collection (the VBA type library is not served by any registry): an ordered
// collection with optional string keys, 1-based like the original. 009 and 003 call Count() and
// Item(index or key); the DXF reader stand-in fills it with Add.
using System;
using System.Collections;
using System.Collections.Generic;

namespace VBA {
	public class Collection : IEnumerable {
		private readonly List<object> items = new List<object>();
		private readonly List<string> keys = new List<string>();

		public int Count() {
			return items.Count;
		}

		/// <summary>Item by 1-based position (any integral number) or by key (string, case-insensitive).</summary>
		public object Item(object index) {
			string key = index as string;
			if (key != null) {
				int found = keys.FindIndex(k => k != null && string.Equals(k, key, StringComparison.OrdinalIgnoreCase));
				if (found < 0)
					throw new ArgumentException("Invalid procedure call or argument: no item with key " + key);
				return items[found];
			}
			int position = Convert.ToInt32(index);
			if (position < 1 || position > items.Count)
				throw new IndexOutOfRangeException("Subscript out of range: " + position);
			return items[position - 1];
		}

		public void Add(object item, string key = null) {
			if (key != null && keys.Exists(k => k != null && string.Equals(k, key, StringComparison.OrdinalIgnoreCase)))
				throw new ArgumentException("This key is already associated with an element of this collection: " + key);
			items.Add(item);
			keys.Add(key);
		}


		public void Clear() {
			items.Clear();
			keys.Clear();
		}

		public IEnumerator GetEnumerator() {
			return items.GetEnumerator();
		}
	}
}
