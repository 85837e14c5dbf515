/*
 * Keeps a set of named fields, each with a list of comparison values, and turns them into a
 * parameterized SQL WHERE condition; it also converts to and from a three-table DataSet so a
 * filter can be saved as XML and reloaded. Within one field, each FieldValue.Build appends its own
 * condition joined by OR into a fresh WhereClause, and Field.Build then appends that group to the
 * request with AND. Parameter names come from the field name plus the value's position, so values
 * never share a name. Simplify folds plain equality values into one comma-separated In value and
 * Unsimplify splits them back; ToDataSet simplifies first, so saved filters hold the folded form.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection.Emit;
using BrareNex.Common;
using BrareNex.Common.Data;
using BrareNex.Common.Extensions;
using BrareNex.Common.Helpers;
using BrareNex.Common.ManagerForms;
using BrareNex.Libraries;

namespace BrareNex.Common.Data
{
	/// <summary>
	/// Class to build a WHERE clause in runtime
	/// </summary>
	/// <remarks>Fields (=DataFields) refer to the WHERE fieldname IN (a,b) clause. As such, values for that same field can be added to grow the IN clause.
	/// Other Options refer to values that are not used for the WHERE clause, but can be used afterwards. For instance, a GroupBy option has no influence
	/// on the WHERE clause, but can be used by a reporting application.</remarks>
	[Serializable] public class WhereClauseBuilder
	{
		#region - DataField internal class -

		[Serializable] public class Field : DataFieldBase
		{
			#region - Properties -

			/// <summary>
			/// List of values to match the field
			/// </summary>
			public List<FieldValue> Values { get { return _Values;} }
			private List<FieldValue> _Values = new List<FieldValue>();

			/// <summary>
			/// Check if this field built filter finds results
			/// </summary>
			public bool IsEmpty
			{
				get { return Values.Count == 0; }
			}

			#endregion

			#region - Public methods -

			/// <summary>
			/// Transform IN values = 67,69 --> 67, 69 to individual values
			/// </summary>
			/// <remarks>Can be used before assigning the where clause to an interface for the user to see</remarks>
			public WhereClauseBuilder.Field Simplify()
			{
				// String and date fields are left alone: a comma inside a string would be split
				// again by Unsimplify, and date equality is widened to a whole-day range in Build,
				// which an In list would lose.
				if (this.DataType.IsString() || this.DataType.IsDateTime())
					return this;
				// Only non-null Equals values are folded, formatted with the invariant culture so
				// decimals use a dot. Example: Equals 67, Equals 69, Greater_Than 100 becomes In
				// "67,69" followed by Greater_Than 100; a single Equals value also becomes a
				// one-item In.
				List<string> pp = Values.Where(item => item.Operator == CompareOperatorEnum.Equals && !item.Value.IsNull()).Select(item => Convert.ToString(item.Value, CultureInfo.InvariantCulture)).ToList();
				if (pp.Count == 0)
					return this;
				List<FieldValue> np = new List<FieldValue>() { new FieldValue(Op: CompareOperatorEnum.In, value: String.Join(",", pp)) };
				np.AddRange(Values.Where(item => !(item.Operator == CompareOperatorEnum.Equals && !item.Value.IsNull())));
				_Values = np;
				return this;
			}

			/// <summary>
			/// Split IN values = 67,69 --> 67 + 69 into individual values
			/// </summary>
			/// <remarks>Can be used after returning from interface that was before simplified</remarks>
			public WhereClauseBuilder.Field Unsimplify()
			{
				if (this.DataType.IsString() || this.DataType.IsDateTime())
					return this;
				// Each In value is split on commas, with empty entries dropped and items trimmed.
				// The results are stored as string Equals values, not numbers, and come before the
				// remaining non-In values.
				List<string> pp = Values.Where(item => item.Operator == CompareOperatorEnum.In).Select(item => item.Value.ToString()).ToList();
				if (pp.Count == 0)
					return this;
				List<FieldValue> np = new List<FieldValue>();
				for (int i = 0; i < pp.Count; i++)
				{
					string[] p = pp[i].Split(new string[] { "," }, StringSplitOptions.RemoveEmptyEntries);
					np.AddRange(p.Select(item => new FieldValue(value: item.Trim(), Op: CompareOperatorEnum.Equals)));
				}
				// If every In value was empty (for instance ","), nothing is replaced and the In
				// values stay as they are.
				if (np.Count == 0)
					return this;
				np.AddRange(Values.Where(item => item.Operator != CompareOperatorEnum.In));
				_Values = np;
				return this;
			}

			public void AddValue(FieldValue item)
			{
				Values.Add(item);
			}

			/// <summary>
			/// The value is boxed to object, so the FilterOperatorEnum overload of FieldValue maps
			/// Starts_With to Greater_Than, Ends_With to Less_Than and anything else to Equals.
			/// </summary>
			public void AddValue(int Value, FilterOperatorEnum Operator = FilterOperatorEnum.Equals)
			{
				AddValue(new FieldValue(Value, Operator));
			}

			public void AddValue(Double Value, FilterOperatorEnum Operator = FilterOperatorEnum.Equals)
			{
				AddValue(new FieldValue(Value, Operator));
			}

			/// <summary>
			/// The string overload of FieldValue is used, so the default Starts_With gives Like
			/// "abc*" for "abc", which Build later turns into "abc%".
			/// </summary>
			public void AddValue(String Value, FilterOperatorEnum Operator = FilterOperatorEnum.Starts_With)
			{
				AddValue(new FieldValue(Value, Operator));
			}

			/// <summary>
			/// Both dates equal gives one Equals value, which Build widens to the whole day.
			/// Different dates give Between. Both null gives an IS NULL test. A single bound gives
			/// Greater_Equal or Less_Equal.
			/// </summary>
			public void AddValue(DateTime? Value1, DateTime? Value2)
			{
				if (Value1.HasValue && Value2.HasValue)
				{
					if (Value1.Value == Value2.Value)
						AddValue(new FieldValue(Value1.Value));
					else
						AddValue(new FieldValue(Value1.Value, Value2.Value, CompareOperatorEnum.Between));
				}
				else if (!Value1.HasValue && !Value2.HasValue)
					AddValue(new FieldValue { Operator = CompareOperatorEnum.Equals, Value = DBNull.Value });
				else
				{
					if (Value1.HasValue)
						AddValue(new FieldValue(Value1.Value, CompareOperatorEnum.Greater_Equal));
					if (Value2.HasValue)
						AddValue(new FieldValue(Value2.Value, CompareOperatorEnum.Less_Equal));
				}
			}

			public void AddValue(Double? Value1, Double? Value2)
			{
				if (Value1.HasValue && Value2.HasValue)
				{
					if (Value1.Value == Value2.Value)
						AddValue(new FieldValue(Value1.Value));
					else
						AddValue(new FieldValue(Value1.Value, Value2.Value));
				}
				else if (!Value1.HasValue && !Value2.HasValue)
					AddValue(new FieldValue { Operator = CompareOperatorEnum.Equals, Value = DBNull.Value });
				else
				{
					if (Value1.HasValue)
						AddValue(new FieldValue(Value1.Value, CompareOperatorEnum.Greater_Equal));
					if (Value2.HasValue)
						AddValue(new FieldValue(Value2.Value, CompareOperatorEnum.Less_Equal));
				}
			}

			/// <summary>
			/// The value is DBNull, so Build writes IS NOT NULL for Not_Equal and IS NULL for every
			/// other operator.
			/// </summary>
			public void AddValueNull(CompareOperatorEnum Op = CompareOperatorEnum.Equals)
			{
				AddValue(new FieldValue(Op));
			}

			public void AddValues(IEnumerable<int> Values)
			{
				for (int i = 0; i < Values.Count(); i++)
				{
					AddValue(Values.ElementAt(i));
				}
			}

			#endregion

			#region - Construction and destruction -
			#endregion

			#region - Internal code -

			internal void Build(WhereClause Req)
			{
				// Simplify runs before building, so the indexes passed to each value refer to the
				// folded list.
				Simplify();
				WhereClause w = new WhereClause("");
				for (int i = 0; i < Values.Count; i++)
				{
					Values[i].Build(w, this, i);
				}
				// The third argument is true only when more than one OR-joined condition was
				// written for this field.
				Req.Append(w, "AND", Values.Count > 1);
			}

			#endregion
		}
		#endregion

		#region - DataFieldValue internal class -

		[Serializable] public class FieldValue
		{
			/// <summary>
			/// The right side value
			/// </summary>
			public object Value { get; set; } = null;

			/// <summary>
			/// Optional right side value for range or between ops
			/// </summary>
			public object Value2 { get; set; } = null;

			/// <summary>
			/// Operator to connect to the right side
			/// </summary>
			public CompareOperatorEnum Operator { get; set; } = CompareOperatorEnum.Equals;

			/// <summary>
			/// Passes DBNull as the value so that Build treats this as a NULL test.
			/// </summary>
			public FieldValue(CompareOperatorEnum Op = CompareOperatorEnum.Equals) : this((object)DBNull.Value, Op)
			{
			}

			public FieldValue(object value, CompareOperatorEnum Op = CompareOperatorEnum.Equals)
			{
				Value = value;
				Operator = Op;
			}

			public FieldValue(object value, FilterOperatorEnum Op)
			{
				Value = value;
				if (Op == FilterOperatorEnum.Starts_With)
					Operator = CompareOperatorEnum.Greater_Than;
				else if (Op == FilterOperatorEnum.Ends_With)
					Operator = CompareOperatorEnum.Less_Than;
				else
					Operator = CompareOperatorEnum.Equals;
			}

			public FieldValue(string value, FilterOperatorEnum Op)
			{
				Value = value;
				if (Op == FilterOperatorEnum.Equals)
					Operator = CompareOperatorEnum.Equals;
				else
					Operator = CompareOperatorEnum.Like;
				if (Op == FilterOperatorEnum.Starts_With)
					Value += "*";
				else if (Op == FilterOperatorEnum.Ends_With)
					Value = "*" + Value;
				else if (Op == FilterOperatorEnum.Contains)
					Value = "*" + Value + "*";
			}

			public FieldValue(object value1, object value2, CompareOperatorEnum Op = CompareOperatorEnum.Between)
			{
				Value = value1;
				Value2 = value2;
				Operator = Op;
			}

			public FieldValue(DataRow Row)
			{
				// Reads a row in the layout written by ToDataSet's Values table; a missing
				// operator value falls back to 0 through dbx.ToInt16.
				Operator = (CompareOperatorEnum)dbx.ToInt16(Row["Operator"], 0);
				Value = Row["Value"].OnNull(null);
				Value2 = Row["Value2"].OnNull(null);
			}

			public override string ToString()
			{
				return Value.IsNull() ? "NULL" : Value.ToString();
			}

			internal void Build(WhereClause Req, WhereClauseBuilder.Field Field, int Index)
			{
				object val = Value, val2 = Value2;
				CompareOperatorEnum op = Operator;
				// For date fields the time part is reset. Equals on a date D becomes Between
				// Time(0, 0, 0) and Time(23, 59, 59) of D. Greater_Than moves to the start of the
				// day, Less_Than and Less_Equal move to the end, and Between spans the start of
				// the first date to the end of the second. Greater_Equal is left unchanged.
				if (Field.DataType.IsDateTime() && !val.IsNull())
				{
					DateTime dt = Convert.ToDateTime(val);
					if (op == CompareOperatorEnum.Equals)
					{
						op = CompareOperatorEnum.Between;
						val = dt.Time(0, 0, 0);
						val2 = dt.Time(23, 59, 59);
					}
					else if (op == CompareOperatorEnum.Greater_Than)
						val = dt.Time(0, 0, 0);
					else if (op == CompareOperatorEnum.Less_Than || op == CompareOperatorEnum.Less_Equal)
						val = dt.Time(23, 59, 59);
					else if (op == CompareOperatorEnum.Between)
					{
						val = dt.Time(0, 0, 0);
						DateTime dt2 = Convert.ToDateTime(val2);
						val2 = dt2.Time(23, 59, 59);
					}
				}
				else if (op == CompareOperatorEnum.Like && !val.IsNull())
					// Translate Asteriks (*) into sql command percent (%) and Questionmark (?) into Underline (_)
					val = val.ToString().Replace("*", "%").Replace("?", "_");

				// Check for NULL -----------------------------------------------
				if (val.IsNull())
				{
					if (op != CompareOperatorEnum.Not_Equal)
						Req.Append(Field.FieldName + " IS NULL", "OR");
					else
						Req.Append(Field.FieldName + " IS NOT NULL", "OR");
				}
				// IN -----------------------------------------------------------
				else if (op == CompareOperatorEnum.In)
				{
					// The parameter prefix is "@" + FieldName + "_" + Index. For field Id at index
					// 0 with "67,69", this produces Id IN (@Id_0i0, @Id_0i1).
					string field = string.Format("@{0}_{1}", Field.FieldName, Index);
					string[] items = val.ToString().Split(new string[] { "," }, StringSplitOptions.RemoveEmptyEntries);
					List<string> names = new List<string>();
					for (int j = 0; j < items.Length; j++)
					{
						string name = field + "i" + j;
						names.Add(name);
						Req.Parameters.Add(name, Field.DataType, items[j].Trim());
					}
					Req.Append(Field.FieldName + " IN (" + String.Join(", ", names) + ")", "OR");
				}
				// BETWEEN ------------------------------------------------------
				else if (op == CompareOperatorEnum.Between)
				{
					// Between uses two parameters with suffixes "f" and "t", for example @Id_1f
					// and @Id_1t.
					string field = string.Format("@{0}_{1}", Field.FieldName, Index);
					Req.Append("(" + Field.FieldName + " >= " + field + "f) AND (" + Field.FieldName + " <= " + field + "t)", "OR");
					Req.Parameters.Add(field + "f", Field.DataType, val);
					Req.Parameters.Add(field + "t", Field.DataType, val2);
				}
				// ELSE ---------------------------------------------------------
				else
				{
					string field = string.Format("@{0}_{1}", Field.FieldName, Index);
					// Every other operator is written as one comparison using its ToSqlOperator
					// text and a single parameter.
					Req.Append(Field.FieldName + " " + op.ToSqlOperator() + " " + field, "OR");
					Req.Parameters.Add(field, Field.DataType, val);
				}
			}
		}
		#endregion

		#region - Properties -

		/// <summary>
		/// List of fields in the Builder (DataField)
		/// </summary>
		public Collections.KeyedCollection<string, WhereClauseBuilder.Field> Fields { get; } = new Collections.KeyedCollection<string, WhereClauseBuilder.Field> (new InsensitiveEqualityComparer());


		/// <summary>
		/// List unfamiliar fields and their value
		/// </summary>
		/// <remarks>Used for instance for storing things as groupby or orderby statements</remarks>
		public Dictionary<string, object> Options { get; } = new Dictionary<string, object>();

		#endregion

		#region - Public methods -

		public void Simplify()
		{
			for (int i = 0; i < Fields.Count; i++)
			{
				Fields[i].Simplify();
			}
		}

		public void Unsimplify()
		{
			for (int i = 0; i < Fields.Count; i++)
			{
				Fields[i].Unsimplify();
			}
		}

		public Field AddField(string FieldName, SqlDbType DataType = SqlDbType.Int)
		{
			// Fields is a keyed collection, so adding a field whose key is already present makes
			// Add throw.
			Field f = new Field { FieldName = FieldName, DataType = DataType };
			Fields.Add(f);
			return f;
		}

		public Field NewField(string FieldName, SqlDbType DataType = SqlDbType.Int)
		{
			// The new field is not added to Fields; it can be passed to Append later.
			Field f = new Field { FieldName = FieldName, DataType = DataType };
			return f;
		}

		/// <summary>
		/// All of the other builder's fields are merged through Append(Field), but its options are
		/// added only for names not already present, so existing options are kept.
		/// </summary>
		public void Append(WhereClauseBuilder Other)
		{
			for (int i = 0; i < Other.Fields.Count; i++)
			{
				Append(Other.Fields[i]);
			}
			if (Other.Options.Count == 0)
				return;
			List<KeyValuePair<string, object>> l = Other.Options.ToList();
			for (int i = 0; i < l.Count; i++)
			{
				if (!Options.ContainsKey(l[i].Key))
					Options.Add(l[i].Key, l[i].Value);
			}
		}

		public Field Append(Field item)
		{
			// When the key already exists, the values are copied into the stored field. The
			// returned object is still the argument, not the field held in the collection.
			if (Fields.Contains(item.KeyForItem))
				Fields[item.KeyForItem].Values.AddRange(item.Values);
			else
				Fields.Add(item);
			return item;
		}

		public WhereClause Build(WhereClause.ModeEnum Mode = WhereClause.ModeEnum.Complex)
		{
			// Building is handed to the WhereClause constructor together with the chosen mode.
			return new WhereClause(this, Mode);
		}

		public DataSet ToDataSet(bool CreateEmpty = false)
		{
			DataSet ds = new DataSet("Filter");
			DataTable fields = ds.Tables.Add("Fields");
			fields.Columns.Add("FieldName", typeof(string));
			fields.Columns.Add("DataType", typeof(int));
			DataTable filters = ds.Tables.Add("Values");
			filters.Columns.Add("FieldName", typeof (string));
			filters.Columns.Add("Operator", typeof(int));
			filters.Columns.Add("Value", typeof(object));
			filters.Columns.Add("Value2", typeof(object));
			DataTable options = ds.Tables.Add("Options");
			options.Columns.Add("Name", typeof (string));
			options.Columns.Add("Value", typeof (object));
			// CreateEmpty returns only the schema. FromFile and FromXml use it so ReadXml fills
			// typed columns.
			if (CreateEmpty)
				return ds;
			// This changes the builder itself: after saving, its fields are left in simplified
			// form.
			Simplify();
			for (int i = 0; i < Fields.Count; i++)
			{
				Field pf = Fields[i];
				fields.Rows.Add(pf.FieldName, (int)pf.DataType);
				for (int f = 0; f < pf.Values.Count; f++)
				{
					FieldValue fd = pf.Values[f];
					// Null values are stored as DBNull because DataRow columns cannot hold a null
					// reference.
					filters.Rows.Add(pf.FieldName, (int)fd.Operator, fd.Value.OnNull(DBNull.Value), fd.Value2.OnNull(DBNull.Value));
				}
			}
			// Set Options
			List<KeyValuePair<string, object>> l = Options.ToList();
			for (int i = 0; i < l.Count; i++)
			{
				options.Rows.Add(l[i].Key, l[i].Value.OnNull(DBNull.Value));
			}
			return ds;
		}

		public void FromDataSet(DataSet ds)
		{
			DataTable fields = ds.Tables["Fields"];
			DataTable filters = ds.Tables["Values"];
			DataTable options = new DataTable();
			// The Options table is optional; an empty placeholder table is used when it is
			// missing. Fields and Values must both be present.
			if (ds.Tables.Contains("Options"))
				options = ds.Tables["Options"];
			// Clearing the collections first means loading replaces the current filter instead of
			// merging into it.
			Fields.Clear();
			Options.Clear();
			for (int f = 0; f < fields.Rows.Count; f++)
			{
				Field pf = AddField(fields.Rows[f]["FieldName"].ToString(), (SqlDbType)dbx.ToInt16(fields.Rows[f]["DataType"], 0));
				// Single quotes in the field name are doubled so the DataTable.Select filter
				// expression stays valid. Loaded values stay in the saved, simplified form until
				// Unsimplify is called.
				DataRow[] dr = filters.Select("FieldName = '" + pf.FieldName.Replace("'", "''") + "'");
				for (int i = 0; i < dr.Length; i++)
				{
					pf.AddValue(new FieldValue(dr[i]));
				}
			}
			for (int i = 0; i < options.Rows.Count; i++)
			{
				// Options is a Dictionary, so a repeated Name row makes Add throw.
				Options.Add(options.Rows[i]["Name"].ToString(), options.Rows[i]["Value"]);
			}
		}

		public void ToFile(string Filename)
		{
			DataSet ds = ToDataSet();
			ds.WriteXml(Filename);
		}

		public string ToXml()
		{
			StringWriter writer = new StringWriter();
			DataSet ds = ToDataSet();
			ds.WriteXml(writer);
			// The XML comes from the same simplified DataSet that ToFile writes, so FromXml reads
			// it back through FromDataSet.
			return writer.ToString();
		}

		public void FromFile(string Filename)
		{
			DataSet ds = ToDataSet(true);
			ds.ReadXml(Filename);
			FromDataSet(ds);
		}

		public void FromXml(string Xml)
		{
			DataSet ds = ToDataSet(true);
			ds.ReadXml(new StringReader(Xml));
			FromDataSet(ds);
		}

		#endregion

		#region - Construction and destruction -
		#endregion
	}
}
