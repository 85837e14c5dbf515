using System;

namespace BrareNex.Common
{
	/// <summary>
	/// One-value level of the Object family: a key with a typed Value1 kept in ObjectBase.
	/// </summary>
	[Serializable]
	public class Object<T1> : ObjectBase
	{
		public Object() : base("", default(T1)) { }
		public Object(string key) : base(key, default(T1)) { }
		public Object(string key, T1 val1) : base(key, val1) { }

		public new T1 Value1
		{
			get { return base.Value1 == null ? default(T1) : (T1)base.Value1; }
			set { base.Value1 = value; }
		}
	}
}
