/*
 * Uses a Field as a filter whose FilterValue entries live in a Values collection that is created
 * with this field as its parent. A typical pass builds the field from a source Field, fills Values
 * from a lookup table with Populate, lists entries for display with GetValuesList, and turns the
 * checked entries into a WhereClauseBuilder.Field with BuildFilter. BuildFilter returns nothing
 * when AllowSkip finds the selection places no restriction. DefaultChecked and CheckedByDefault
 * are shared state: Populate reads them, and GetValuesList can switch DefaultChecked to Some.
 */
using BrareNex.Common.Collections;
using BrareNex.Common.Data;
using BrareNex.Common.Extensions;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;

namespace BrareNex.Common.ManagerForms
{
  [Serializable]
  public class FilterField: Field
  {
    /// <summary>
    /// Populate calls this once per row. Returning false marks that value as Denied.
    /// </summary>
    public delegate bool HasAccessDelegate(FilterField Field, object Value);

    public FilterField() : base()
    {
      // The parent reference lets CreateNew read FilterType and DataType.
      Values = new FilterValueCollection(this);
    }

    public FilterField(Field Src, FilterTypeEnum filterType, bool IsReq) : this()
    {
      initFrom(Src);
      FilterType = filterType;
      if (IsReq) {
        initOptions(FieldOptionEnum.FilterEngine_Required);
      }
    }

    public FilterField(Field Src, FilterFieldDef Options) : this(Src, Options.FldType, Options.IsRequired)
    {
      LookupFilter = Options.LookupFilter;
      // Keys are appended to any already present. Any key at all switches the field to
      // DefaultChecked.Some.
      CheckedByDefault.AddRange(Options.CheckedByDefault);
      if (CheckedByDefault.Count > 0) {
        DefaultChecked = DefaultCheckedEnum.Some;
      }
      ValueStyles.AddRange(Options.ValueStyles, false);
    }
    [DefaultValue(FilterTypeEnum.Standard_Checkbox)]
    public FilterTypeEnum FilterType { get; set; } = FilterTypeEnum.Standard_Checkbox;
    [DefaultValue(typeof(DefaultCheckedEnum), "All")]
    public DefaultCheckedEnum DefaultChecked { get; set; } = DefaultCheckedEnum.All;
    public List<object> InternalCheckedValues { get; set; } = new List<object>();
    public List<string> CheckedByDefault { get; set; } = new List<string>();
    public string LookupFilter { get; set; } = "-1";
    public KeyedCollection<string, FilterValueStyle> ValueStyles { get; } = new KeyedCollection<string, FilterValueStyle>();


    public override bool IsLookup {
      // True whenever LookupTableNo is anything other than -1.
      get { return LookupTableNo != -1; }
    }

    public FilterValueCollection Values { get; set; }

    public virtual void Reset(bool? NewState = null)
    {
      // NewState, including null, is passed unchanged to each value's own Reset.
      for (int i = 0; i <= Values.Count - 1; i++) {
        Values[i].Reset(NewState);
      }
    }

    public virtual void ResetValue(WhereClauseBuilder.FieldValue Value, bool NewState = true)
    {
      // The temporary value is not added to the collection. It is of the subtype CreateNew picks
      // for this field, and it exists only so that its KeyForItem can be computed from Value.
      FilterValue TmpValue = Values.CreateNew(false);
      TmpValue.LoadFrom(Value);

      FilterValue I = Values.FirstOrDefault(f => f.KeyForItem == TmpValue.KeyForItem);
      if (I == null) {
        // Checkbox filters ignore keys they do not already hold. Other filter types add the
        // temporary value and then reset it.
        if (FilterType == FilterTypeEnum.Standard_Checkbox)
        {
          return;
        }
        I = TmpValue;
        this.Values.Add(I);
      }
      I.Reset(NewState);
    }

    public virtual void Expand(bool Expanded = true)
    {
    }

    public override Field initFrom(Field Src)
    {
      base.initFrom(Src);
      // base.initFrom runs first here, unlike in Column. On an exact FilterField source,
      // ValueStyles is replaced rather than merged.
      if (Src.GetType() == typeof(FilterField)) {
        FilterField f = (FilterField)Src;
        FilterType = f.FilterType;
        DefaultChecked = f.DefaultChecked;
        ValueStyles.Clear();
        ValueStyles.AddRange(f.ValueStyles, false);
      }
      return this;
    }

    public FilterField initChecked(
      DefaultCheckedEnum FldChecked,
      params string[] CheckedKeys
    )
    {
      // Appends keys without clearing earlier ones and returns this, so calls can be chained.
      DefaultChecked = FldChecked;
      CheckedByDefault.AddRange(CheckedKeys);
      return this;
    }

    //Returns the values list, including the internal checked values
    public List<FilterValue> GetValuesList()
    {
      List<FilterValue> ret = new List<FilterValue>();
      bool foundNull = false;
      // This adds -1 to InternalCheckedValues itself, not only to the result, so later calls find
      // the list non-empty and do not add it again.
      if (Options.Contains(FieldOptionEnum.Standard_AllowNull_NotChecked) && InternalCheckedValues.Count == 0) {
        InternalCheckedValues.Add(-1);
      }

      for (int i = 0; i < InternalCheckedValues.Count; i++) {
        // Internal entries come first and are checked. Their text is numbered, for example
        // "Internal Value 0".
        ret.Add(new FilterValue(InternalCheckedValues[i], String.Format("Internal Value {0}",i), true, ValueStateEnum.Internal));
      }

      for (int i = 0; i < Values.Count; i++) {
        ret.Add(Values[i]);
        // A null entry is recognised by its key equalling "NULL" in any letter case.
        foundNull = foundNull || Values[i].KeyForItem.ToUpper() == "NULL";
      }

      if (AllowNull && !foundNull && FilterType == FilterTypeEnum.Standard_Checkbox) {
        FilterValue nullValue = new FilterValue(
          DBNull.Value,
          NullValueText,
          true
        );

        // Inserting at InternalCheckedValues.Count places the null entry right after the internal
        // entries. With 1 internal value and 3 values, it lands at index 1, ahead of all regular
        // values.
        ret.Insert(InternalCheckedValues.Count, nullValue);
      }

      //Bit fields :
      if (DataType == SqlDbType.Bit && Values.Count == 0) {
        ret.Add(new FilterValue(1, "Yes"));
        ret.Add(new FilterValue(0, "No"));
      }

      // Every returned entry, internal and synthetic ones included, gets its checked state from
      // the key list. The entries taken from Values are the same objects, so their Checked state
      // changes in Values too.
      if (CheckedByDefault?.Count > 0) {
        DefaultChecked = DefaultCheckedEnum.Some;
        for (int i = 0; i < ret.Count; i++) {
          ret[i].DefaultChecked = CheckedByDefault.Contains(ret[i].KeyForItem);
          ret[i].Checked = ret[i].DefaultChecked;
        }
      }
      return ret;
    }

    public WhereClauseBuilder.Field BuildFilter()
    {
      if (AllowSkip())
        return null;

      WhereClauseBuilder.Field Ret = new WhereClauseBuilder.Field() { FieldName = FieldName, DataType = DataType};
      // Only entries in Values count here. Internal, null and Yes/No entries made by GetValuesList
      // are not part of Values. Each checked value adds its own condition to Ret.
      List<FilterValue> Vals = Values.Where(item => item.Checked).ToList();
      for (int i = 0; i < Vals.Count; i++)
        Vals[i].BuildFilter(Ret);

      return Ret;
    }

    public void BuildFilter(WhereClauseBuilder Bldr)
    {
      WhereClauseBuilder.Field Field = BuildFilter();
      if (Field != null) {
        Bldr.Append(Field);
      }
    }

    //If HasAccess is nothing, no param check required.
    public void Populate(DataTable Tbl, HasAccessDelegate HasAccess)
    {
      // The table must carry fldPK and fldDescription extended properties. A missing one yields
      // null, and calling ToString on it throws.
      string PK = Tbl.ExtendedProperties["fldPK"].ToString();
      string Txt = Tbl.ExtendedProperties["fldDescription"].ToString();
      for (int i = 0; i < Tbl.Rows.Count; i++) {
        //Adds Primary Key to value array
        FilterValue Val = new FilterValue(Tbl.Rows[i], PK, Txt, true);

        //Check if current user has access to the value
        bool HasAccess2 = !(Options.Contains(FieldOptionEnum.Standard_ValueAccessCheck) && HasAccess != null) || HasAccess(this, Tbl.Rows[i][PK]);
        Val.State = (HasAccess2)?ValueStateEnum.Normal:ValueStateEnum.Denied;

        // A row is checked when DefaultChecked is All, or when it is Some and the row's key is
        // listed. Any other setting leaves the row unchecked.
        Val.Checked = DefaultChecked == DefaultCheckedEnum.All
          || (DefaultChecked == DefaultCheckedEnum.Some && CheckedByDefault.Contains(Val.KeyForItem));

        if (ValueStyles.Contains(Val.KeyForItem)) {
          Val.Style = ValueStyles[Val.KeyForItem];
        }

        // Existing values are not cleared, so populating twice duplicates the entries.
        Values.Add(Val);
      }
    }

    protected bool AllowSkip()
    {
      // With either option set on a checkbox filter, the filter is never skipped. Otherwise it is
      // skipped when nothing is checked, or when a checkbox filter has every value checked. For
      // example, 5 of 5 checked means no restriction and is skipped, while 2 of 3 checked on an
      // input filter is not skipped.
      if (!(Options.Contains(FieldOptionEnum.Standard_AllowNull_NotChecked) || Options.Contains(FieldOptionEnum.Standard_ValueAccessCheck))
        || FilterType != FilterTypeEnum.Standard_Checkbox) {
        int count = Values.Count(f => f.Checked);
        if (count == 0 || (FilterType == FilterTypeEnum.Standard_Checkbox && count == Values.Count))
          return true;
      }

      return false;
    }
  }
}
