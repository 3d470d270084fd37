/*
 * Keeps an observable list in step with a SortedDictionary so the visible order follows the keys.
 * Add, Remove and the key indexer update both stores. Add and Remove take the list position from
 * the dictionary's value order and report it through DeviceAdded or DeviceRemoved. Enumerating
 * through IEnumerable yields the dictionary's values.
 */
namespace GaltaLio.Models
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Linq;

    /// <summary>
    ///  Collection that is always in key sorted order
    /// </summary>
    public class SortedObservableCollection<TKey, TValue> : ObservableCollection<TValue>, IEnumerable<TValue>
        where TKey : IComparable
    {
        public Action<int> DeviceAdded;
        public Action<int> DeviceRemoved;
        public Action<int> DeviceEdited;

        protected SortedDictionary<TKey, TValue> SortedItems = new SortedDictionary<TKey, TValue>();

        public TValue this[TKey key]
        {
            get => SortedItems[key];
            // A missing key throws before anything changes; the new value takes the old value's
            // list position.
            set
            {
                var index = Items.IndexOf(SortedItems[key]);
                SortedItems[key] = value;
                SetItem(index, value);
            }
        }

        /// <summary>
        /// With keys 1 and 3 present, adding key 2 lands at index 1. A duplicate key throws in
        /// SortedDictionary.Add before the list changes.
        /// </summary>
        public void Add(TKey key, TValue value)
        {
            SortedItems.Add(key, value);
            var index = SortedItems.Values.ToList().IndexOf(value);
            InsertItem(index, value);
            DeviceAdded?.Invoke(index);
        }

        /// <summary>
        /// Because it is declared with new, this version runs only when called through this type;
        /// it invokes no callback.
        /// </summary>
        public new void Clear()
        {
            SortedItems.Clear();
            base.Clear();
        }

        public ICollection<TKey> Keys => SortedItems.Keys;
        public ICollection<TValue> Values => SortedItems.Values;

        public bool ContainsKey(TKey key)
        {
            return SortedItems.ContainsKey(key);
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return SortedItems.Values.GetEnumerator();
        }

        IEnumerator<TValue> IEnumerable<TValue>.GetEnumerator()
        {
            return SortedItems.Values.GetEnumerator();
        }

        /// <summary>
        /// An absent key is ignored. The position is taken while the value is still in the
        /// dictionary.
        /// </summary>
        public void Remove(TKey key)
        {
            if (!ContainsKey(key))
            {
                return;
            }

            var item = SortedItems[key];
            var index = SortedItems.Values.ToList().IndexOf(item);

            SortedItems.Remove(key);
            RemoveItem(index);
            DeviceRemoved?.Invoke(index);
        }

        public TValue Get(TKey key)
        {
            return SortedItems[key];
        }
    }
}
