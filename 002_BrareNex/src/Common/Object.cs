/*
 * Key/value holders with a string key and one to five values, each reachable by number through
 * Get. ObjectBase stores the key, an untyped Value1 and a free Tag. Each generic level adds one
 * typed value and overrides Count, Get and ToString, returning its own value or deferring to the
 * level below. Object2<T> is two values of one type.
 */
using System;
using BrareNex.Libraries;

namespace BrareNex.Common
{
	/// <summary>
	/// Get(0) returns the key, and Get(1) to Get(Count) return the values.
	/// </summary>
	[Serializable]
	public class ObjectBase : IIndexableObject<string>
	{
		public ObjectBase(string key = "", object Value = null) { Key = key; Value1 = Value; }

		public virtual int Count { get { return 1; } }

		public string Key         { get; set; } = "";
		public object Value1 { get; set; } = null;
		public object Tag  { get; set; } = null;
		
		public virtual object Get(int Nr)
		{
			// Zero and any negative number return the key, and numbers above 1 return null at this
			// level.
			if      (Nr <= 0) return this.Key;
			else if (Nr == 1) return this.Value1;
			else
				return null;
		}

		/// <summary>
		/// A null result cast to a non-nullable value type throws NullReferenceException, and a
		/// wrong type throws InvalidCastException.
		/// </summary>
		public virtual T Get<T>(int Nr)
		{
			return (T)Get(Nr);
		}

		public string KeyForItem { get { return Key; } }

		public override string ToString() { return "Key: " + Key + " = " + (Value1 == null ? "null" : Value1.ToString()); }
	}

	/// <summary>
	/// Each generic level adds one value. Get returns the new value for its own index and passes
	/// every other index to the base, so index n maps to Value n. The Object&lt;T1&gt; base is
	/// declared outside this file.
	/// </summary>
	[Serializable]
	public class Object<T1, T2> : Object<T1>, IIndexableObject<string>
	{
		/// <summary>
		/// Constructors without values pass default(T1) to the base.
		/// </summary>
		public Object() : base("", default(T1)) { }
		public Object(string key) : base(key, default(T1)) { }
		public Object(string key, T1 val1, T2 val2) : base(key, val1) { Value2 = val2; }
		
		public T2 Value2 { get; set; }

		public override int Count { get { return 2; } }
		
		public override object Get(int Nr)
		{
			if      (Nr == 2) return this.Value2;
			else 
				return base.Get(Nr);
		}
		
		public override string ToString()
		{
			if (this.Value2 != null)
				return base.ToString() + ", " + this.Value2.ToString();
			else
				return base.ToString() + ", null";
		}
	}

	[Serializable]
	public class Object2<T> : Object<T, T>
	{
		public Object2() { }
		public Object2(string key) : base(key) { }
		public Object2(string key, T val1, T val2) : base(key, val1, val2) { }
	}
	
	[Serializable]
	public class Object<T1, T2, T3> : Object<T1, T2>
	{
		public Object() { }
		/// <summary>
		/// Uses the base's parameterless constructor and assigns the key afterwards.
		/// </summary>
		public Object(string key) { this.Key = key; }
		public Object(string key, T1 val1, T2 val2, T3 val3)
		{
			this.Key = key;
			this.Value1 = val1;
			this.Value2 = val2;
			this.Value3 = val3;
		}
		
		public T3 Value3 { get; set; }

		public override int Count { get { return 3; } }
		
		public override object Get(int Nr)
		{
			if      (Nr == 3) return this.Value3;
			else 
				return base.Get(Nr);
		}
		
		public override string ToString()
		{
			if (this.Value3 != null)
				return base.ToString() + ", " + this.Value3.ToString();
			else
				return base.ToString() + ", null";
		}
	}
	
	[Serializable]
	public class Object<T1, T2, T3, T4> : Object<T1, T2, T3>
	{
		public Object() { }
		public Object(string key) { this.Key = key; }
		public Object(string key, T1 val1, T2 val2, T3 val3, T4 val4)
		{
			this.Key = key;
			this.Value1 = val1;
			this.Value2 = val2;
			this.Value3 = val3;
			this.Value4 = val4;
		}
		
		public T4 Value4 { get; set; }

		public override int Count { get { return 4; } }
		
		public override object Get(int Nr)
		{
			if      (Nr == 4) return this.Value4;
			else 
				return base.Get(Nr);
		}
		
		public override string ToString()
		{
			if (this.Value4 != null)
				return base.ToString() + ", " + this.Value4.ToString();
			else
				return base.ToString() + ", null";
		}
	}

	[Serializable]
	public class Object<T1, T2, T3, T4, T5> : Object<T1, T2, T3, T4>
	{
		public Object() { }
		public Object(string key) { this.Key = key; }
		
		public T5 Value5 { get; set; }
		
		public override int Count { get { return 5; } }
		
		public override object Get(int Nr)
		{
			// Compares with Count, which is 5 here. A subclass that overrides Count changes which
			// index reaches Value5.
			if      (Nr == Count) return this.Value5;
			else 
				return base.Get(Nr);
		}

		/// <summary>
		/// Each level appends its value, or "null", after the text from the level below, so the
		/// five values come out in order.
		/// </summary>
		public override string ToString()
		{
			if (this.Value5 != null)
				return base.ToString() + ", " + this.Value5.ToString();
			else
				return base.ToString() + ", null";
		}
	}

}
