/*
 * Wraps a list of FilterValue entries bound to the FilterField that owns them. CreateNew reads the
 * owner's FilterType and DataType to pick which FilterValue subtype to build. Add, Clear,
 * Contains, Remove and item access are virtual, so derived collections can change how entries are
 * stored. IndexOf matches entries by KeyForItem, while Contains and Remove rely on the list's own
 * equality.
 */
using BrareNex.Common.Extensions;
using BrareNex.Common.Helpers;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace BrareNex.Common.ManagerForms
{
  [Serializable]
  public class FilterValueCollection: ICollection<FilterValue>, IEnumerable<FilterValue>, IEnumerable, ICollectionBase<FilterValue>
  {
    private List<FilterValue> Items = new List<FilterValue>();
    /// <summary>
    /// CreateNew dereferences this reference, so a collection built with a null parent throws
    /// there.
    /// </summary>
    private FilterField FilterField = null;
    public FilterValueCollection(FilterField parent)
    {
      FilterField = parent;
    }

    public virtual int Count {
      get { return Items.Count; }
    }

    public bool IsReadOnly {
      get { return false; }
    }

    public virtual void Add(FilterValue item)
    {
      Items.Add(item);
    }

    public virtual void Clear()
    {
      Items.Clear();
    }

    public virtual bool Contains(FilterValue item)
    {
      return Items.Contains(item);
    }

    public virtual bool Remove(FilterValue item)
    {
      return Items.Remove(item);
    }

    protected virtual FilterValue getItem(int index)
    {
      return Items[index];
    }

    protected virtual void setItem(int index, FilterValue value)
    {
      Items[index] = value;
    }

    public FilterValue this[int index] {
      get { return getItem(index); }
      set { setItem(index, value); }
    }

    public int IndexOf(FilterValue item)
    {
      for (int i = 0; i < Count; i++) {
        // A different object with the same key counts as a match.
        if (item.KeyForItem == this[i].KeyForItem) {
          return i;
        }
      }

      return -1;
    }

    public void AddRange(IEnumerable<FilterValue> Items)
    {
      // The parameter hides the Items field, so this loop reads the argument. Count() and
      // ElementAt may walk a lazy sequence again on every step. Each entry goes through the
      // virtual Add.
      for (int i = 0; i < Items.Count(); i++) {
        Add(Items.ElementAt(i));
      }
    }

    public FilterValue CreateNew(bool AddToCollection = true)
    {
      FilterValue ret = new FilterValue();
      // Only Input_Control filters get typed values. Date types are tested before string and then
      // numeric types, and any other type keeps a plain FilterValue.
      if (FilterField.FilterType == FilterTypeEnum.Input_Control) {
        if (FilterField.DataType.IsDateTime()) {
          ret = new FilterValue.DateValue(null, null, true);
        }
        else if (FilterField.DataType.IsString()) {
          ret = new FilterValue.StringValue();
        }
        else if (FilterField.DataType.IsNumeric()) {
          ret = new FilterValue.NumericValue(null, null, true);
        }
      }
      // FilterField.ResetValue passes false so that it can compute a key without changing the
      // collection.
      if (AddToCollection) {
        Add(ret);
      }
      return ret;
    }

    public FilterValue Add(object ID, string Text, bool Selected = true, ValueStateEnum State = ValueStateEnum.Normal)
    {
      FilterValue filterVal = new FilterValue(ID, Text, Selected, State);
      Add(filterVal);

      return filterVal;
    }

    public void CopyTo(FilterValue[] array, int arrayIndex)
    {
      if (array == null) {
        throw new ArgumentNullException("array");
      }

      if (arrayIndex < 0) {
        throw new IndexOutOfRangeException();
      }

      // There is no check that the array has room, so writing past its end throws
      // IndexOutOfRangeException part-way through the copy.
      for (int i = 0; i < this.Count; i++) {
        array[arrayIndex + i] = this[i];
      }
    }

    public IEnumerator<FilterValue> GetEnumerator()
    {
      return new Enumerator<FilterValue>(this);
    }

    IEnumerator IEnumerable.GetEnumerator()
    {
      return new Enumerator<FilterValue>(this);
    }
  }
}
