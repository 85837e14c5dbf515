using System;

namespace BrareNex.Common
{
	// This class is to pass any type of object via a very simple message
	public class ObjectEventArgs<T> : EventArgs
	{
		public ObjectEventArgs() { }
		public ObjectEventArgs(T Item) { this.Item = Item; }
		
		/// <summary>
		/// NonSerialized on these fields has no effect because the class is not marked
		/// Serializable.
		/// </summary>
		[NonSerialized]
		private T _Item = default(T);
		public T Item
		{
			get { return _Item; }
			set { _Item = value; }
		}
	
		/// <summary>
		/// A handler sets Cancel to signal the raiser; the raiser decides what to do with it.
		/// </summary>
		public bool Cancel { get; set; } = false;
		
		public object Tag { get; set; } = null;
	}
	
	public class ObjectEventArgs<T, V> : ObjectEventArgs<T>
	{
		public ObjectEventArgs() { }
		public ObjectEventArgs(T Item, V Value) : base(Item) { this.Value = Value; }

		[NonSerialized]
		private V _Value = default(V);
		public V Value
		{
			get { return _Value; }
			set { _Value = value; }
		}
	}
}
