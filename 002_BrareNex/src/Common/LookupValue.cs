/*
 * Pairs an integer ID with display text, built directly, copied, or read from a DataRow. IsSet
 * records whether an ID was ever assigned, so a parameterless instance counts as empty, as does
 * any ID below zero. The type converts implicitly to string, int and short, and through
 * IConvertible to numeric types, clamping the narrow ones. PopulateList builds one instance per
 * table row, optionally behind a leading null item.
 */
using System;
using System.Data;
using System.Collections.Generic;

using BrareNex.Common.Extensions;
using BrareNex.Libraries;

namespace BrareNex.Common
{
    [Serializable()]
    public class LookupValue : IIndexableObject<String>, IItem, IConvertible
    {
        //============================== Backend ==============================//
        #region [ Backend ]
        private int _id = -1;
        /// <summary>
        /// False only after the parameterless constructor or copying from null. Every ID assignment
        /// and the id/text constructor set it.
        /// </summary>
        private bool IsSet = false;
        #endregion[ Backend ]
        //============================== Propertys ==============================//
        #region [ Propertys ]
        public int ID
        {
            //Used for PK, or Function parameters...
            get { return _id; }
            set { _id = value; IsSet = true; }
        }
        public virtual string Text { get; set; } = "";
        #endregion[ Propertys ]
        //============================== Constructors ==============================//
        #region [ Constructors ]
        //1
        public LookupValue() { }

        //2
        public LookupValue(int id, string txt) { _id = id; Text = txt; IsSet = true; }

        //3
        public LookupValue(DataRow Row, string fldId, string fldText, int IdOnNull = -1, string TextOnNull = "")
            : this(-1, "")
        {
            // The chained constructor sets IsSet first, so the instance is not treated as unset
            // even when Set stores IdOnNull.
            Set(Row, fldId, fldText, IdOnNull, TextOnNull);
        }

        //4
        public LookupValue(DataRow Row, string fldText, int IdOnNull = -1, string TextOnNull = "")
            : this(-1, "")
        {
            Set(Row, fldText, IdOnNull, TextOnNull);
        }

        //5. "CAST" constructor
        public LookupValue(LookupValue Src)
        {
            // A null source leaves ID at -1 and IsSet false, so the copy counts as empty.
            if (Src == null) return;
            ID = Src.ID;
            Text = Src.Text;
            IsSet = true;
        }
        #endregion[ Constructors ]
        //============================== Methods ==============================//
        #region [ Methods ]
        public virtual bool IsEmpty() { return ID < 0 || !IsSet; }
        /// <summary>
        /// Keyed by ID, so instances with the same ID share a key.
        /// </summary>
        public virtual string KeyForItem => ID.ToString();
        /// <summary>
        /// Returns "" whenever IsEmpty judges Text empty, instead of Text itself.
        /// </summary>
        public override string ToString() { return Text.IsEmpty() ? "" : Text; }
        public void Set(int id, string txt = "")
        {
            ID = id;
            Text = txt;
        }
        /// <summary>
        /// A missing id column is treated as DBNull and gives IdOnNull. For the text, a missing
        /// column whose name contains brackets is passed to dbx.GetValue; otherwise it gives
        /// TextOnNull. A non-numeric id throws in Convert.ToInt32.
        /// </summary>
        public void Set(DataRow Row, string fldId, string fldText, int IdOnNull = -1, string TextOnNull = "")
        {
            object oId = DBNull.Value;
            object oText = DBNull.Value;

            if (Row.Table.Columns.Contains(fldId)) oId = Row[fldId];
            if (Row.Table.Columns.Contains(fldText)) oText = Row[fldText];
            else if (fldText.Contains("[") && fldText.Contains("]")) //Fallback to an expression over the row's fields
            {
                oText = dbx.GetValue(Row, fldText);
            }

            if (Convert.IsDBNull(oId)) ID = IdOnNull; else ID = Convert.ToInt32(oId);
            if (Convert.IsDBNull(oText)) Text = TextOnNull; else Text = oText.ToString();
        }
        public void Set(DataRow Row, string fldText, int IdOnNull = -1, string TextOnNull = "")
        { //Here's the same idea as Enums ... where the DataValue is 1 DataField and 1 DataText.

            // Example: fldText "Customer" reads its id from the "CustomerID" column.
            Set(Row, fldText + "ID", fldText, IdOnNull, TextOnNull);
        }
        #endregion[ Methods ]
        //============================== Additional ==============================//
        #region [ Additional ]
        //1
        public static List<LookupValue> PopulateList(DataTable Tbl, string fldID, string fldText, LookupValue NullItem = null)
        {
            List<LookupValue> Lst = new List<LookupValue>();
            if (NullItem != null)
                Lst.Add(NullItem);

            for (int i = 0; i < Tbl.Rows.Count; i++)
            {
                // Rows use the default IdOnNull of -1, so a row with a null id yields an empty
                // item.
                Lst.Add(new LookupValue(Tbl.Rows[i], fldID, fldText));
            }

            return Lst;
        }

        /// <summary>
        /// A null LookupValue throws NullReferenceException here, as in the int and short
        /// operators.
        /// </summary>
        public static implicit operator String(LookupValue value)
        { return value.Text; }

        public static implicit operator int(LookupValue value) { return value.ID; }

        /// <summary>
        /// The cast wraps in the default unchecked context. Example: ID 70000 becomes 4464.
        /// </summary>
        public static implicit operator short(LookupValue value) { return (short)value.ID; }

        /// <summary>
        /// Returns a fresh ID/Text copy, or null only when NullIfEmpty is true and the value is
        /// empty.
        /// </summary>
        public LookupValue Value(bool NullIfEmpty = false)
        {
            if (IsEmpty() && NullIfEmpty) return null;
            else return new LookupValue(ID, Text);
        }
        #endregion[ Additional ]

        #region [ IConvertible ]
        public TypeCode GetTypeCode()
        {
            return TypeCode.Object;
        }

        public bool ToBoolean(IFormatProvider provider)
        {
            // An empty value with ID -1 still converts to true.
            return (ID != 0); //Anything not Empty = True
        }

        public char ToChar(IFormatProvider provider)
        {
            return ' '; //No sentido.
        }

        public sbyte ToSByte(IFormatProvider provider)
        {
            // Out-of-range IDs clamp instead of wrapping. Example: ID 300 gives 127 here and 255
            // from ToByte, and -5 gives 0 from ToByte.
            if (ID < sbyte.MinValue) return sbyte.MinValue;
            else if (ID > sbyte.MaxValue) return sbyte.MaxValue;
            else return (sbyte)ID;
        }

        public byte ToByte(IFormatProvider provider)
        {
            if (ID < byte.MinValue) return byte.MinValue;
            else if (ID > byte.MaxValue) return byte.MaxValue;
            else return (byte)ID;
        }

        public short ToInt16(IFormatProvider provider)
        {
            if (ID < short.MinValue) return short.MinValue;
            else if (ID > short.MaxValue) return short.MaxValue;
            else return (short)ID;
        }

        public ushort ToUInt16(IFormatProvider provider)
        {
            if (ID < ushort.MinValue) return ushort.MinValue;
            else if (ID > ushort.MaxValue) return ushort.MaxValue;
            else return (ushort)ID;
        }

        public int ToInt32(IFormatProvider provider)
        {
            return ID;
        }

        public uint ToUInt32(IFormatProvider provider)
        {
            // The unchecked cast wraps negatives. Example: -1 gives 4294967295.
            return (uint)ID;
        }

        public long ToInt64(IFormatProvider provider)
        {
            return ID;
        }

        public ulong ToUInt64(IFormatProvider provider)
        {
            // The cast goes through uint before widening, so -1 gives 4294967295 rather than the
            // ulong maximum.
            return (uint)ID;
        }

        public Single ToSingle(IFormatProvider provider)
        {
            return ID;
        }

        public Double ToDouble(IFormatProvider provider)
        {
            return ID;
        }

        public Decimal ToDecimal(IFormatProvider provider)
        {
            return ID;
        }

        public DateTime ToDateTime(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }

        public String ToString(IFormatProvider provider)
        {
            return Text;
        }

        public object ToType(Type conversionType, IFormatProvider provider)
        {
            // Only int, short, byte, string and bool are handled. Any other type returns null
            // instead of throwing.
            if (conversionType == typeof(int)) return ToInt32(provider);
            else if (conversionType == typeof(short)) return ToInt16(provider);
            else if (conversionType == typeof(byte)) return ToByte(provider);
            else if (conversionType == typeof(String)) return ToString(provider);
            else if (conversionType == typeof(Boolean)) return ToBoolean(provider);
            else return null;
        }

        #endregion[ IConvertable ]
    }
}
