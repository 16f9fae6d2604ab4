using System;
using System.ComponentModel;
using System.Runtime.Serialization;

namespace CydaRio
{
    [Serializable]
    public class Util_BindingList<T> : BindingList<T>, IDeserializationCallback
    {
        [NonSerialized]
        private bool m_IsInMoving;

        [NonSerialized]
        private T[] m_LoadedItems;

        /// <summary>True on both lists while MoveItem removes the item and inserts it again.</summary>
        public bool IsInMoving
        {
            get { return m_IsInMoving; }
        }

        /// <summary>Moves the item at oldIndex before the item that stood at InsertBeforeIndex
        /// (counted before the removal), or, with NewList, to position InsertBeforeIndex of NewList.</summary>
        public virtual T MoveItem(int oldIndex, int InsertBeforeIndex, Util_BindingList<T> NewList = null)
        {
            T item = this[oldIndex];
            Util_BindingList<T> target = NewList ?? this;
            if (target == this && InsertBeforeIndex > oldIndex)
            {
                InsertBeforeIndex--;
            }
            m_IsInMoving = true;
            target.m_IsInMoving = true;
            try
            {
                RemoveAt(oldIndex);
                target.Insert(InsertBeforeIndex, item);
            }
            finally
            {
                m_IsInMoving = false;
                target.m_IsInMoving = false;
            }
            return item;
        }

        public bool MoveUp(T item)
        {
            int idx = IndexOf(item);
            if (idx <= 0)
            {
                return false;
            }
            MoveItem(idx, idx - 1);
            return true;
        }

        public bool MoveDown(T item)
        {
            int idx = IndexOf(item);
            if (idx < 0 || idx >= Count - 1)
            {
                return false;
            }
            MoveItem(idx, idx + 2);
            return true;
        }

        public void OnItemChanged(T item)
        {
            int idx = IndexOf(item);
            if (idx >= 0)
            {
                OnListChanged(new ListChangedEventArgs(ListChangedType.ItemChanged, idx));
            }
        }

        /// <summary>Restores the items written by SaveTo (for ISerializable subclasses).</summary>
        protected void LoadFrom(SerializationInfo info)
        {
            m_LoadedItems = (T[])info.GetValue("Util_BindingList.Items", typeof(T[]));
            foreach (T item in m_LoadedItems)
            {
                Items.Add(item);
            }
        }

        // Items that refer back to their owner may still be missing from the array while the
        // constructor runs: the formatter fills them in by the end of the deserialization.
        // Setting each item again also hooks its PropertyChanged; subclasses hook their own
        // handlers to the loaded items in OnItemsLoaded, not in their constructor.
        void IDeserializationCallback.OnDeserialization(object sender)
        {
            if (m_LoadedItems == null)
            {
                return;
            }
            bool raise = RaiseListChangedEvents;
            RaiseListChangedEvents = false;
            for (int i = 0; i < m_LoadedItems.Length; i++)
            {
                base.SetItem(i, m_LoadedItems[i]);
            }
            RaiseListChangedEvents = raise;
            m_LoadedItems = null;
            OnItemsLoaded();
        }

        /// <summary>Called once the items restored by LoadFrom are all in place.</summary>
        protected virtual void OnItemsLoaded()
        {
        }

        protected void SaveTo(SerializationInfo info)
        {
            T[] items = new T[Count];
            CopyTo(items, 0);
            info.AddValue("Util_BindingList.Items", items);
        }
    }

    [Serializable]
    public class Util_BindingList2<T> : Util_BindingList<T>, ISerializable
    {
        public Util_BindingList2()
        {
        }

        protected Util_BindingList2(SerializationInfo info, StreamingContext context)
        {
            LoadFrom(info);
        }

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            SaveTo(info);
        }

        /// <summary>Adds a clone of every item to target.</summary>
        public void CloneTo(Util_BindingList2<T> target)
        {
            foreach (T item in this)
            {
                target.Add((T)((ICloneable)item).Clone());
            }
        }
    }
}
