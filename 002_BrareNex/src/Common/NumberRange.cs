/*
 * Holds an optional lower and upper bound of one numeric struct type and answers containment,
 * comparison, equality, display and percentage questions about them. Both constructors go through
 * Set, and the DataRow path converts column values to the generic type through ConvertFromObject.
 * Contains and CompareTo work on a sorted copy, so reversed bounds still behave as a range, while
 * Equals compares the bounds as stored.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Runtime.Serialization;

using BrareNex.Common;
using BrareNex.Common.Extensions;

namespace BrareNex.Common
{
	/// <summary>
	/// A missing bound leaves that side open, and comparing with a single value is defined as
	/// containment.
	/// </summary>
	[Serializable]
	public class NumberRange<TNumeric> : IEquatable<NumberRange<TNumeric>>, IComparable<TNumeric>, IEquatable<TNumeric> where TNumeric : struct, IComparable<TNumeric>, IComparable, IEquatable<TNumeric>
	{
		public NumberRange(TNumeric? from = null, TNumeric? to = null) { this.Set(from, to); }
		public NumberRange(DataRow Row, string fldFrom, string fldTo)  { this.Set(Row, fldFrom, fldTo); }
		
		/// <summary>
		/// Both bound fields are serialized as optional fields, so data saved without them still
		/// loads, with both bounds null.
		/// </summary>
		[OptionalField]
		private TNumeric? _From = default(TNumeric?);
		public TNumeric? From
		{
			get { return _From; }
			set { _From = value; }
		}
		
		[OptionalField]
		private TNumeric? _To = default(TNumeric?);
		public TNumeric? To
		{
			get { return _To; }
			set { _To = value; }
		}
		
		public bool IsNull { get { return (!From.HasValue && !To.HasValue); } }

		public void Set(TNumeric? from = null, TNumeric? to = null)
		{
			this.From = from;
			this.To = to;
		}
		
		public void Set(DataRow Row, string fldFrom, string fldTo)
		{
			this.From = ConvertFromObject(Row[fldFrom]);
			this.To = ConvertFromObject(Row[fldTo]);
		}
		
		public NumberRange<TNumeric> Sort()
		{
			NumberRange<TNumeric> res = new NumberRange<TNumeric>(this.From, this.To);
			if (!this.From.HasValue || !this.To.HasValue) return res;
			
			TNumeric tmp = this.From.Value;
			// Swaps into the copy only when From is greater than To, and this instance is never
			// changed.
			if (tmp.CompareTo(this.To.Value) > 0) { res.To = res.From.Value; res.From = this.To.Value; }
			
			return res;
		}
		
		/// <summary>
		/// Treats From as a share of To and scales it to MaxValue. From 1 and To 3 give 0.333… ×
		/// 100 = 33.33, rounded to 33. decimal Math.Round rounds halves to even, so 1 of 8 gives
		/// 12.5, shown as 12. A missing bound or a zero To returns 0.
		/// </summary>
		public decimal AsPercentage(decimal MaxValue = 100, int NrDecimals = 0)
		{
			if (this.To.HasValue == false || this.From.HasValue == false || Convert.ToDecimal(this.To.Value) == 0) return 0;
			
			decimal ret = (Convert.ToDecimal(this.From.Value) / Convert.ToDecimal(this.To.Value));
			return Math.Round(ret * MaxValue, NrDecimals);
		}

		public override string ToString()
		{
			string Format = "#,##0.##";
			// int, byte and short get no decimal places. Other types show up to two, and
			// separators follow the current culture.
			if (typeof(TNumeric).IsIn(typeof(int), typeof(byte), typeof(short)))
				Format = "#,##0";
			
			if (this.From.HasValue && this.To.HasValue)
				return string.Format("{0:" + Format + "} - {1:" + Format + "}", this.From.Value, this.To.Value);
			else if (this.From.HasValue)
				return string.Format(">= {0:" + Format + "}", this.From.Value);
			else if (this.To.HasValue)
				return string.Format("<= {0:" + Format + "}", this.To.Value);
			else
				return "Not Specified";
		}
		
		public bool Contains(TNumeric value)
		{
			NumberRange<TNumeric> rng = this.Sort();
			
			if (rng.From.HasValue && rng.To.HasValue)
				return (rng.From.Value.CompareTo(value) <= 0 && rng.To.Value.CompareTo(value) >= 0);
			else if (rng.From.HasValue)
				return rng.From.Value.CompareTo(value) <= 0;
			else if (rng.To.HasValue)
				return rng.To.Value.CompareTo(value) >= 0;
			else
				return false;
		}
		
		public bool Equals(NumberRange<TNumeric> other)
		{
			// A null other throws NullReferenceException. Bounds are compared as stored, so 1–5
			// and 5–1 are not equal.
			if (this.IsNull && other.IsNull) return true;
			
			var TestFrom = (this.From.HasValue == false && other.From.HasValue == false) || (this.From.HasValue && other.From.HasValue && this.From.Value.Equals(other.From.Value));
			var TestTo   = (this.To.HasValue   == false && other.To.HasValue   == false) || (this.To.HasValue   && other.To.HasValue   && this.To.Value.Equals(other.To.Value));
			
			return (TestFrom && TestTo);
		}
		
		/// <summary>
		/// A null range returns 1 and a contained value returns 0. Outside a two-bound range the
		/// sign follows the value's side: below gives negative, above positive. With only From set
		/// the value lies below it (-1), and with only To set it lies above it (1).
		/// </summary>
		public int CompareTo(TNumeric other)
		{
			NumberRange<TNumeric> rng = this.Sort();
			
			if (rng.IsNull)
				return 1;
			else if (rng.Contains(other))
				return 0;
			else if (rng.From.HasValue && rng.To.HasValue)
				return other.CompareTo(this.From.Value);
			else if (rng.From.HasValue)
				return -1;
			else
				return 1;
		}
		
		public bool Equals(TNumeric other) { return this.Contains(other); }
		
		/// <summary>
		/// Returns null for values that IsNull reports. Otherwise known numeric types go through
		/// the matching Convert call and are boxed to reach TNumeric. Other types are unboxed
		/// directly, which throws InvalidCastException if the boxed type differs.
		/// </summary>
		private TNumeric? ConvertFromObject(object Value)
		{
			if (Value.IsNull()) return null;
			
			if      (typeof(TNumeric) == typeof(decimal)) return (TNumeric)(object)Convert.ToDecimal(Value);
			else if (typeof(TNumeric) == typeof(short)) return (TNumeric)(object)Convert.ToInt16(Value);
			else if (typeof(TNumeric) == typeof(byte)) return (TNumeric)(object)Convert.ToByte(Value);
			else if (typeof(TNumeric) == typeof(int)) return (TNumeric)(object)Convert.ToInt32(Value);
			else if (typeof(TNumeric) == typeof(long)) return (TNumeric)(object)Convert.ToInt64(Value);
			else if (typeof(TNumeric) == typeof(float)) return (TNumeric)(object)Convert.ToSingle(Value);
			else if (typeof(TNumeric) == typeof(double)) return (TNumeric)(object)Convert.ToDouble(Value);
			else return (TNumeric)Value;
		}
	}
}
