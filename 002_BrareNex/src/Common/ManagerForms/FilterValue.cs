/*
 * Models one selectable value in a filter list, with subclasses for free-text, numeric-range and
 * date-range criteria. Each value has an ID, display text, a checked flag and a state. Checked
 * bends the stored flag to the state, so Denied values read unchecked and Internal values read
 * checked. Most setters call UpdateUI, which raises PropertyChanged; the range subclasses first
 * recompute ID from their range. BuildFilter writes a value into a WhereClauseBuilder field and
 * LoadFrom reads one back, giving a round trip between UI state and a where clause.
 */
using BrareNex.Common.Data;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using System;
using System.Data;
using System.Linq;

namespace BrareNex.Common.ManagerForms
{
    [Serializable]
    public class FilterValue : IIndexableObject<string>
    {
        #region Events *******
        /// <summary>
        /// Raised by UpdateUI, so any subclass that overrides UpdateUI must call the base version
        /// to keep the event firing.
        /// </summary>
        public event EventHandler PropertyChanged;
        #endregion Events 
        #region Properties ************************************
        private string _Text = "";
        public string Text { get => _Text; set { _Text = value; UpdateUI(); } }
        /// <summary>
        /// DBNull marks "no ID" by default; KeyForItem and IsEmpty treat DBNull and null alike.
        /// </summary>
        public object ID { get; set; } = DBNull.Value;
        /// <summary>
        /// Read only by Reset, and only when it is called without an explicit new state.
        /// </summary>
        public bool DefaultChecked { get; set; } = true;

        private bool _Checked = true;
        private bool _ForceVisible = false;
        private ValueStateEnum _State = ValueStateEnum.Normal;
        public FilterValueStyle Style { get; set; } = null;
        #endregion Properties 
        #region Constructors ************************************
        public FilterValue() { }

        /// <summary>
        /// Writes _Text and _Checked straight to the fields, so no event fires for them; only the
        /// State assignment goes through UpdateUI.
        /// </summary>
        public FilterValue(object id, string txt, bool Selected = true, ValueStateEnum state = ValueStateEnum.Normal)
        {
            ID = id;
            _Text = txt;
            _Checked = Selected;
            State = state;
        }

        /// <summary>
        /// Takes the ID and text from two named columns of the row; a DBNull text becomes an empty
        /// string through ToString.
        /// </summary>
        public FilterValue(DataRow Row, string fldID, string fldText, bool Selected = true) : this(Row[fldID], Row[fldText].ToString(), Selected, ValueStateEnum.Normal) { }
        #endregion Constructors 
        #region Derived Property ************************************
        public ValueStateEnum State { get => _State; set { _State = value; UpdateUI(); } }
        /// <summary>
        /// Internal always reads checked and Denied always reads unchecked, whatever _Checked
        /// holds; other states return the stored flag. Example: State Denied with _Checked true
        /// reads false.
        /// </summary>
        public bool Checked { get { return (State == ValueStateEnum.Internal || (_Checked && State != ValueStateEnum.Denied)); }
            set {
                    _Checked = value;
                    // The stored flag is coerced as well. Denied clears it, Hidden clears it
                    // unless ForceVisible is set, and Internal sets it.
                    if (State == ValueStateEnum.Denied) { _Checked = false; }
                    else if (State == ValueStateEnum.Hidden && !ForceVisible) { _Checked = false; }
                    else if (State == ValueStateEnum.Internal) { _Checked = true; }
                    if (_Checked != value)  UpdateUI(); 
                } }
        public bool ForceVisible {
            get => _ForceVisible;
            // Internal values ignore this setter, so their ForceVisible keeps its current value
            // and no event is raised.
            set { if (State != ValueStateEnum.Internal) { _ForceVisible = value; UpdateUI(); } }
        }
        /// <summary>
        /// Depends on the numeric order of ValueStateEnum: states whose value is at or below
        /// UserEditable are visible, and any higher state needs ForceVisible.
        /// </summary>
        public bool IsVisible { get { return ForceVisible || State <=ValueStateEnum.UserEditable; } }
        #endregion Derived Properties
        #region ToStrings ************************************
        /// <summary>
        /// Null and DBNull share the key "NULL". Other IDs are upper-cased and trimmed, so " abc"
        /// and "ABC" produce the same key in a keyed collection.
        /// </summary>
        public virtual string KeyForItem { get { if (ID == null || Convert.IsDBNull(ID)) return "NULL"; else return ID.ToString().ToUpper().Trim(); } }
        public override string ToString() { return Text; }
        /// <summary>
        /// Hashes the normalised key rather than the text, so values with the same key hash alike.
        /// </summary>
        public override int GetHashCode() { return KeyForItem.GetHashCode(); }
        #endregion ToStrings 
        #region Methods **************************************
        public virtual void BuildFilter(WhereClauseBuilder.Field AppendTo)
        {
            // The base class adds its raw ID as one value of the field, so a DBNull ID is passed
            // on as it is.
            AppendTo.AddValue(new WhereClauseBuilder.FieldValue(ID));
        }
        /// <summary>
        /// With no NewState, a Hidden value resets to unchecked and any other value returns to
        /// DefaultChecked. Either way the Checked setter then applies its state rules, so the
        /// result can differ from the request. Example: Reset(true) on a Denied value returns
        /// false.
        /// </summary>
        public bool Reset(bool? NewState = null, bool RaiseEvent = true)
        {
            if (NewState == null)
                Checked = DefaultChecked && State != ValueStateEnum.Hidden;
            else Checked = (bool)NewState;

          
            // Raises the event whether or not Checked changed; pass false when resetting many
            // values and refresh once afterwards.
            if (RaiseEvent) UpdateUI();
            return Checked; 
        }

        internal virtual void LoadFrom(WhereClauseBuilder.FieldValue Value)
        {
            // Copies only the first value into ID; text, state and checked flag are left
            // untouched.
            ID = Value.Value;
            UpdateUI();
        }
        #endregion Methods 
        #region Additional ************************************

        /// <summary>
        /// Null, DBNull, and IDs whose string form the IsEmpty extension reports as empty all count
        /// as empty.
        /// </summary>
        public virtual bool IsEmpty() { return ID == null || Convert.IsDBNull(ID) || ID.ToString().IsEmpty(); }

        protected virtual void UpdateUI()
        {
            if (PropertyChanged != null) PropertyChanged(this, new EventArgs());
        }

        #endregion Additional 
        #region Format Classes **********************************************

        /// <summary>
        /// Free-text criterion: ID holds the search text and Operator chooses where wildcards go
        /// around it. Instances are created with State UserEditable.
        /// </summary>
        [Serializable]
        public class StringValue : FilterValue
        {
            private FilterOperatorEnum _Operator = FilterOperatorEnum.Starts_With;
            /// <summary>
            /// Used only for display in ToString; GetSqlValue writes its own asterisks before
            /// converting them.
            /// </summary>
            private const string Wildcard = "*";

            public FilterOperatorEnum Operator { get => _Operator; set {
                    _Operator = value;
                    UpdateUI();
                } }

            /// <summary>
            /// Empty search text with a placeholder label, so IsEmpty is true until text is set.
            /// </summary>
            public StringValue() : base("", "<Not Specified>", true, ValueStateEnum.UserEditable) { }
            public StringValue(string Find, FilterOperatorEnum Operator = FilterOperatorEnum.Starts_With) : base(Find, "", true, ValueStateEnum.UserEditable) {
                this.Operator = Operator;
                // Text is copied from ToString only here, so later changes to Operator or ID do
                // not update Text.
                Text = ToString();
            }

            /// <summary>
            /// Example with ID "ab": Starts_With gives ab*, Ends_With gives *ab, Contains gives
            /// *ab*, Equals_with_Wildcards gives = ab, and Equals or any other operator gives =
            /// "ab".
            /// </summary>
            public override string ToString()
            {
                if (Operator == FilterOperatorEnum.Starts_With) return ID?.ToString() + Wildcard;
                else if (Operator == FilterOperatorEnum.Ends_With) return Wildcard + ID?.ToString();
                else if (Operator == FilterOperatorEnum.Contains) return Wildcard + ID?.ToString() + Wildcard;
                else if (Operator == FilterOperatorEnum.Equals_with_Wildcards) return "= " + ID?.ToString();
                else return "= \"" + ID?.ToString() + "\"";
            }

            public override void BuildFilter(WhereClauseBuilder.Field AppendTo)
            {

                // When the ID is null or its text is empty, GetSqlValue returns empty and nothing
                // is added to the field.
                string v = GetSqlValue();
                if (v.IsEmpty()) return;

                AppendTo.AddValue(ID.ToString(), Operator);
            }

            /// <summary>
            /// Builds a LIKE-style pattern. With Contains, "a*b_" is stripped of wildcard
            /// characters to "ab", wrapped to "*ab*" and converted to "%ab%". With
            /// Equals_with_Wildcards, "a*b?" keeps its wildcards and becomes "a%b_". With Equals,
            /// the text is returned unchanged.
            /// </summary>
            private string GetSqlValue()
            {
                string rtn = ID?.ToString() ?? "";

                if (rtn.IsEmpty()) return "";

                if (Operator.IsIn(FilterOperatorEnum.Starts_With, FilterOperatorEnum.Ends_With, FilterOperatorEnum.Contains))
                    rtn = rtn.Replace("*", "").Replace("%", "").Replace("?", "").Replace("_", "");

                if (Operator.IsIn(FilterOperatorEnum.Starts_With, FilterOperatorEnum.Contains))
                    rtn = rtn + "*";
                if (Operator.IsIn(FilterOperatorEnum.Ends_With, FilterOperatorEnum.Contains))
                    rtn = "*" + rtn;

                if (Operator != FilterOperatorEnum.Equals)
                    rtn = rtn.Replace("*", "%").Replace("?", "_");

                return rtn;
            }

            /// <summary>
            /// Reverses the display mapping. An Equals comparison keeps the text under Equals.
            /// Otherwise, more than two * or ? characters select Equals_with_Wildcards and keep the
            /// text as it is. Failing that, asterisks at the ends select Contains, Starts_With or
            /// Ends_With and are then removed. Examples: "*ab*" gives Contains with ID "ab", while
            /// "a?b" leaves Equals with ID "a?b".
            /// </summary>
            internal override void LoadFrom(WhereClauseBuilder.FieldValue Value)
            {
                // A null source clears the ID and returns early, leaving Operator unchanged and
                // raising no final event.
                if (Value.Value.IsNull()) { ID = null; return; }

                string Src = Value.Value.ToString();
                Operator = FilterOperatorEnum.Equals;
                if (Value.Operator != CompareOperatorEnum.Equals)
                {
                    if (Src.Count(f => f.IsIn('*', '?')) > 2) Operator = FilterOperatorEnum.Equals_with_Wildcards;
                    else
                    {
                        if (Src.StartsWith("*") && Src.EndsWith("*")) Operator = FilterOperatorEnum.Contains;
                        else if (Src.EndsWith("*")) Operator = FilterOperatorEnum.Starts_With;
                        else if (Src.StartsWith("*")) Operator = FilterOperatorEnum.Ends_With;
                        Src = Src.Replace("*", "");
                    }
                }

                ID = Src;
                UpdateUI();
            }
        }
        /// <summary>
        /// Numeric range criterion whose ID is recomputed from the range's string form each time
        /// UpdateUI runs.
        /// </summary>
        [Serializable]
        public class NumericValue : FilterValue
        {
            public double? From { get => NumberRange.From; set { NumberRange.From = value; UpdateUI(); } }
            public double? To { get => NumberRange.To; set { NumberRange.To = value; UpdateUI(); } }
            /// <summary>
            /// Replacing NumberRange directly neither refreshes ID nor raises the event; only the
            /// From and To setters do.
            /// </summary>
            public NumberRange<double> NumberRange { get; set; } = new NumberRange<double>(0);

            public NumericValue(double? From = null, double? To = null, bool Selected = true)
            {
                NumberRange = new NumberRange<double>(From, To);
                // Setting State runs UpdateUI, which fills ID from the range just built.
                State = ValueStateEnum.Custom;
            }

            public override bool IsEmpty() { return NumberRange.IsNull; }

            protected override void UpdateUI() { ID = ToString(); base.UpdateUI(); }
            public override string ToString() { return NumberRange.ToString(); }

            public override void BuildFilter(WhereClauseBuilder.Field AppendTo)
            {
                // Adds From and To as one two-part value; LoadFrom reads them back from Value and
                // Value2.
                AppendTo.AddValue(NumberRange.From, NumberRange.To);
            }

            internal override void LoadFrom(WhereClauseBuilder.FieldValue Value)
            {
                // Both bounds are cleared first, so a missing second value leaves To null rather
                // than keeping its old number.
                NumberRange.From = null; NumberRange.To = null;
                if (!Value.Value.IsNull()) NumberRange.From = Convert.ToDouble(Value.Value);
                if (!Value.Value2.IsNull()) NumberRange.To = Convert.ToDouble(Value.Value2);
                UpdateUI();
            }
        }


        /// <summary>
        /// Date range criterion whose Operator follows from which ends are set: both give Contains,
        /// only From gives Starts_With, only To gives Ends_With, and neither gives Equals.
        /// </summary>
        [Serializable]
        public class DateValue : FilterValue
        {
            #region Properties **************************************************************
            /// <summary>
            /// Starts as today to today, but the constructor overwrites both ends, so a default
            /// DateValue has both ends null.
            /// </summary>
            DateRange DateRange = new DateRange(DateTime.Today, DateTime.Today);
            public DateTime? dtmFrom { get => DateRange.From; set { DateRange.From = ProcessDate(value); UpdateUI(); } }
            public DateTime? dtmTo { get => DateRange.To; set { DateRange.To = ProcessDate(value); UpdateUI(); } }
            public FilterOperatorEnum Operator
            {
                get
                {
                    if (DateRange.From != null && DateRange.To != null) { return FilterOperatorEnum.Contains; }
                    else if (DateRange.From != null) { return FilterOperatorEnum.Starts_With; }
                    else if (DateRange.To != null) { return FilterOperatorEnum.Ends_With; }
                    else return FilterOperatorEnum.Equals;
                }
            }
            #endregion Properties 
            #region Methods *****************************************************************

            public DateValue(DateTime? From = null, DateTime? To = null, bool Selected = true)
            {
                dtmFrom = From; dtmTo = To;
                State = ValueStateEnum.Custom;
            }

            public override bool IsEmpty() { return DateRange.IsNull; }

            protected override void UpdateUI()
            {
                // ID encodes the range as two yyyy-MM-dd parts joined by a colon, with NULL
                // standing in for a missing end.
                ID = dtmFrom.ToString("yyyy-MM-dd", "NULL") + ":" + dtmTo.ToString("yyyy-MM-dd", "NULL");
                base.UpdateUI();
            }

            public override string ToString()
            {
                return DateRange.ToRelativeString();
            }

            public override void BuildFilter(WhereClauseBuilder.Field AppendTo)
            {
                DateRange.BuildFilter(AppendTo, false);
            }

            internal override void LoadFrom(WhereClauseBuilder.FieldValue Value)
            {
                // Writes the range directly rather than through dtmFrom and dtmTo, so ProcessDate
                // is not applied to loaded dates.
                DateRange.From = null; DateRange.To = null;
                if (!Value.Value.IsNull()) DateRange.From = Convert.ToDateTime(Value.Value);
                if (!Value.Value2.IsNull()) DateRange.To = Convert.ToDateTime(Value.Value2);
                UpdateUI();
            }
            private DateTime? ProcessDate(DateTime? value)
            {
                // A null date stays null; any other date is passed through the Time extension.
                if (value != null) return ((DateTime)value).Time();
                else return value;
            }
            #endregion Methods 
        }



        #endregion Format Classes
    }
}
