/*
 * Typed item list for a bar, built on CollectionBase so that inserts, removals and clears pass
 * through its hooks. At run time the hooks give new items unique names, initialise them through
 * BarItemFactory and keep each item's Index equal to its position; in design mode that work is
 * left to the designer. Changes, and every PropertyChanged event of a contained item, are reported
 * through the internal Changed event. The bar is told when items are added and when its selected
 * item is removed.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using DorteRix.Controls;
using DorteRix.Controls.Bars;


namespace DorteRix.Controls.Bars
{
	#region BarItemCollection Class

	[Serializable]
    public class BarItemCollection<T> : System.Collections.CollectionBase where T : BarItem
	{
		#region Private Instance Fields

		/// <summary>
		/// The owning bar, consulted for its Initialised and design-mode state and for its selected
		/// item.
		/// </summary>
		private Bar pBar;

		#endregion

		#region Construction

		internal BarItemCollection( Bar bar )
		{
			pBar = bar;
		}
		#endregion
	
		#region Public Instance Properties

		#region this Property

		public T this[int index]
		{
			get 
			{ 
				return (T)List[index];
			}
			// Replacing an item moves the PropertyChanged subscription from the old item to the
			// new one, then reports a Modify change.
			set
			{
				UnsubscribeToNotifyChanged((T)List[index]);

				List[index] = value;

				SubscribeToNotifyChanged(value);

				RaiseChangedEvent(BarItemCollectionChangedEventArgs.TypeOfChange.Modify, "");
			}
		}

		#endregion

		#region this[] Property

		/// <summary>
		/// Lookup by item name; both get and set throw ApplicationException when no item has that
		/// name.
		/// </summary>
		public T this[string name]
		{
			get 
			{
				return GetItem(name);
			}
			set
			{
				T oldItem = GetItem(name);
				int index = List.IndexOf(oldItem);

				this[index] = value;
			}
		}

		#endregion

		#endregion

		#region Public Instance Methods

		#region Add()		

		public int Add(T newItem)
		{
			return List.Add(newItem);
		}
		#endregion

		#region Contains()

		public bool Contains(T item)
		{
			return List.Contains(item);
		}
		#endregion

		#region Find()

		/// <summary>
		/// Linear search by Name that returns null when nothing matches.
		/// </summary>
		internal T Find(string name)
		{
			foreach(T item in List)
			{
				if (item.Name == name)
				{
					return item;
				}
			}

			return default(T);
		}
		#endregion

		#region IndexOf()

		public int IndexOf(T item)
		{
			return List.IndexOf(item);
		}
		#endregion

		#region Insert()

		public void Insert(int index, T item)
		{
			List.Insert(index, item);
		}
		#endregion

		#region Remove()

		public void Remove(T item)
		{
			List.Remove(item);
		}
		#endregion
		
		#region RemoveAt()

		public void RemoveAt(int index)
		{
			List.RemoveAt(index);
		}
		#endregion

		#region SortOnIndex()

		/// <summary>
		/// Sorts InnerList, which bypasses the CollectionBase hooks, so reordering raises no change
		/// events.
		/// </summary>
		internal void SortOnIndex()
		{
			InnerList.Sort(new BarItemIndexComparer());
        }
        #endregion 

        #region Clear()
        public void Clear()
        {
            List.Clear();
        }
        #endregion

        #endregion 

        #region Internal Instance Properties

		#region Bar Property

		internal Bar Bar
		{
			get 
			{ 
				return pBar;
			}
			set 
			{ 
				pBar = value;
			}
		}
		#endregion

		#endregion

		#region Private Instance Methods
		#region GetItem()
		private T GetItem(string name)
		{
			T item = Find(name);

			if (item == null) 
			{
				throw new System.ApplicationException(string.Format("The item '{0}' is undefined.", name));
			}

			return item;
		}
		#endregion

		#region IntegerValueOf()
		/// <summary>
		/// Returns the number held in a name suffix, or 0 when the suffix is empty or contains any
		/// non-digit. For example, "12" gives 12, while "" and "2a" give 0.
		/// </summary>
		private int IntegerValueOf(string stringValue)
		{
			string trimmedValue = (string)stringValue;

			if (trimmedValue.Length == 0)
			{
				return 0;
			}

			for (int index = 0; index < trimmedValue.Length; index ++)
			{
				if (!Char.IsDigit(trimmedValue, index))
				{
					return 0;
				}
			}

			return int.Parse(stringValue);
		}
		#endregion

		#region MakeUniqueName()
		/// <summary>
		/// Builds the item's type name followed by one more than the highest number other items
		/// already use after that prefix. For example, for type TabItem with items TabItem1,
		/// TabItem4 and TabItemX, the highest number is 4, so the new name is TabItem5.
		/// </summary>
		private string MakeUniqueName(BarItem newItem)
		{
			string name = newItem.GetType().Name;

			int highestValue = 0;

			foreach(T item in List)
			{
				if (item != newItem)
				{
					if ((item.Name.Length >= name.Length) && (item.Name.Substring(0, name.Length) == name))
					{
						highestValue  = Math.Max(highestValue, IntegerValueOf(item.Name.Substring(name.Length)));
					}
				}
			}

			int uniqueValue = highestValue + 1;

			return name + uniqueValue.ToString();
		} 
		#endregion

		#region ManageItemName()
		/// <summary>
		/// An empty name gets a generated one; a given name must be unique, or ValidateName throws.
		/// </summary>
		private void ManageItemName(T newItem)
		{
			if (newItem.Name == "")
			{
				newItem.Name = MakeUniqueName(newItem);
			}
			else
			{
				ValidateName(newItem);
			}
		}
		#endregion

		#region OnClear()

		/// <summary>
		/// CollectionBase does not call OnRemoveComplete for a clear, so every item is unsubscribed
		/// here before the list is emptied.
		/// </summary>
		protected override void OnClear()
		{
            foreach (T item in List)
            {
                UnsubscribeToNotifyChanged(item);
            }

			base.OnClear();
        }

        protected override void OnClearComplete()
        {
            base.OnClearComplete();
            RaiseChangedEvent(BarItemCollectionChangedEventArgs.TypeOfChange.Cleared, "");
        }

        #endregion 

		#region OnInsertComplete()

		/// <summary>
		/// Items inserted before the bar is initialised are only subscribed and reported to the
		/// bar. After initialisation, a run-time insert is also named, initialised at its index and
		/// renumbered, and any insert raises Add.
		/// </summary>
		protected override void OnInsertComplete(int index, object value)
		{
			base.OnInsertComplete(index, value);

			T newItem = (T)value;
			if (newItem != null)
			{
				if (pBar.Initialised)
				{
					if (!pBar.IsDesignMode)
					{
						ManageItemName(newItem);

						BarItemFactory.InitialiseItem(true, false, pBar, newItem, index);

						UpdateItemsIndex();
					}

					RaiseChangedEvent(BarItemCollectionChangedEventArgs.TypeOfChange.Add, "");
				}

				SubscribeToNotifyChanged(newItem);

                pBar.OnItemAdded(Count);
            }
		}

		private void OnPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs args)
		{
			RaiseChangedEvent(BarItemCollectionChangedEventArgs.TypeOfChange.Modify, args.PropertyName);
		}
		#endregion

		#region OnRemoveComplete()

		/// <summary>
		/// Renumbering runs only outside design mode. If the removed item was selected, the
		/// selection moves to the first remaining item, or to null when none remain.
		/// </summary>
		protected override void OnRemoveComplete(int index, object value)
		{
			// Make base call first.
			base.OnRemoveComplete(index, value);

			UnsubscribeToNotifyChanged((T)value);

			if (!pBar.IsDesignMode)
			{					
				UpdateItemsIndex();
			}

			RaiseChangedEvent(BarItemCollectionChangedEventArgs.TypeOfChange.Delete, "");

			if (value == pBar.SelectedItem)
			{
				if (List.Count > 0)
				{
					pBar.SelectedItem = this[0];
				}
				else
				{
					pBar.SelectedItem = null;
				}
			}
		}
		#endregion

		#region RaiseChangedEvent()

		private void RaiseChangedEvent(BarItemCollectionChangedEventArgs.TypeOfChange typeOfChange, string property)
		{
			if (Changed != null)
			{
				BarItemCollectionChangedEventArgs args = new BarItemCollectionChangedEventArgs(typeOfChange, property);
				Changed(this, args);
			}
		}
		#endregion

		#region SubscribeToNotifyChanged()

		private void SubscribeToNotifyChanged(BarItem item)
		{
			item.PropertyChanged += new System.ComponentModel.PropertyChangedEventHandler(OnPropertyChanged);
		}
		#endregion

		#region UnsubscribeToNotifyChanged()

		private void UnsubscribeToNotifyChanged(BarItem item)
		{
			item.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler(OnPropertyChanged);
		}
		#endregion

		#region UpdateItemsIndex()

		/// <summary>
		/// Sets Index through its property descriptor only where it differs from the item's
		/// position, then sorts InnerList on Index.
		/// </summary>
		private void UpdateItemsIndex()
		{
			try
			{
				pBar.SuspendLayout();

				PropertyDescriptor indexprop = TypeDescriptor.GetProperties(typeof(BarItem)).Find("Index", false);
				for (int i = 0; i < Count; i++)
				{
					BarItem item = (BarItem)List[i];
					if (item.Index != i)
					{
						indexprop.SetValue(item, i);
					}
				}

				SortOnIndex();
			}
			finally
			{
				pBar.ResumeLayout(false);
			}
		}
		#endregion

		#region ValidateName()

		/// <summary>
		/// Throws when another item already has newItem's name; newItem itself is skipped, since it
		/// may already be in the list.
		/// </summary>
		private void ValidateName(BarItem newItem)
		{
			foreach(T item in List)
			{
				if (item != newItem)
				{
					if (item.Name == newItem.Name)
					{
						throw new System.ApplicationException("Cannot add an item called '" + newItem.Name + "' as there is already such an item present. The names of the items must be unique.");
					}
				}
			}
		}

		#endregion

		#endregion

		#region Events

		internal event BarItemCollectionChangedEventHandler Changed;

		#endregion
	}
	#endregion

	#region BarItemIndexComparer Class

	/// <summary>
	/// Orders items by Index with nulls first; the generic comparer delegates here.
	/// </summary>
	class BarItemIndexComparer : System.Collections.IComparer
	{
        public BarItemIndexComparer()
		{

		}

		public int Compare(object item1, object item2)
		{
			return CompareBarItems(item1 as BarItem, item2 as BarItem);
        }

        internal static int CompareBarItems(BarItem barItem1, BarItem barItem2)
        {
            if (barItem1 == null && barItem2 == null)
            {
                return 0;
            }
            else if (barItem1 == null)
            {
                return -1;
            }
            else if (barItem2 == null)
            {
                return 1;
            }
            else
            {
                return barItem1.Index.CompareTo(barItem2.Index);
            }
        }
	}
	#endregion 

    #region BarItemIndexComparer<TBarItem> Class

    class BarItemIndexComparer<TBarItem> : IComparer<TBarItem> where TBarItem : BarItem
    {
        public BarItemIndexComparer()
        {

        }

        public int Compare(TBarItem barItem1, TBarItem barItem2)
        {
            return BarItemIndexComparer.CompareBarItems(barItem1, barItem2);
        }
    }
    #endregion 
}
