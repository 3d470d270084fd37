/*
 * Keeps Params in a list whose positions are meant to match each Param's Index. Add fills any gap
 * up to the new Index with blank Params of the same Type from Param.GetEmpty, and Get looks up by
 * list position, returning null outside the list. The generic subclass adds typed access and
 * ICollection<T> members over the same list.
 */
using System.Linq;
using System.Collections.Generic;
using System.Collections;

namespace GaltaLio.Domain.MemoryMap.Params
{
    public class ParamCollection : IEnumerable
    {
        public List<Param> Params { get; }

        public int Count => Params.Count;
        public bool Empty => Params.Count == 0;
        /// <summary>
        /// Read from the last element, so it holds only while the list stays in Index order.
        /// </summary>
        public int MaxIndex => Params.Count > 0 ? Params.Last().Index : -1;

        public ParamCollection()
        {
            Params = new List<Param>();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return Params.GetEnumerator();
        }

        public void Set<T>(ICollection<T> paramsCollection) where T : Param
        {
            Params.Clear();
            foreach (var param in paramsCollection)
                Params.Add(param);
        }

        public Param Get(int index)
        {
            if (index < 0 || index >= Params.Count)
                return null;

            return Params[index];
        }

        public T Get<T>(int index) where T : Param
        {
            if (index < 0 || index >= Params.Count)
                return null;

            // A direct cast, so an element of another type throws InvalidCastException instead of
            // returning null.
            return (T)Params[index];
        }

        public void Add(Param param)
        {
            // Example: on an empty collection, adding a param with Index 3 first adds blanks at 0,
            // 1 and 2. An Index at or below MaxIndex adds no blanks and goes on the end.
            for (int i = MaxIndex + 1; i < param.Index; ++i)
            {
                Param empty = Param.GetEmpty(param.Type, i);
                Params.Add(empty);
            }
            Params.Add(param);
        }

        public void Clear()
        {
            Params.Clear();
        }
    }

    public class ParamCollection<T> : ParamCollection, ICollection<T>
        where T : Param
    {
        public T ElementAt(int index) => Get<T>(index);

        IEnumerator<T> IEnumerable<T>.GetEnumerator()
        {
            // Copies into a new list and casts each element, so any element that is not a T throws
            // InvalidCastException.
            List<T> list = new List<T>();
            foreach (var p in Params)
                list.Add((T)p);
            return list.GetEnumerator();
        }

        public void Add(T item)
        {
            for (int i = MaxIndex + 1; i < item.Index; ++i)
            {
                Param empty = Param.GetEmpty(item.Type, i);
                Params.Add(empty);
            }
            Params.Add(item);
        }

        public bool Contains(T item) => Params.Contains(item);

        public void CopyTo(T[] array, int arrayIndex) => Params.CopyTo(array, arrayIndex);

        public bool Remove(T item) => Params.Remove(item);

        /// <summary>
        /// Never assigned, so it is always false.
        /// </summary>
        public bool IsReadOnly { get; }

        public override string ToString() => $"Collection of <{typeof(T).Name}> [{Count}]";
    }
}
