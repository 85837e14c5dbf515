using System.Collections.Generic;
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Runtime.Serialization;
using System.Windows.Forms.Design;
using BrareNex.Libraries;

namespace BrareNex.Common.Collections
{
	/// <summary>
	/// Same functionality as a regular Keyed Collection, but now the Get result can be returned directly or resorted to on-the-fly defaulting to a new or given value
	/// This way property is kept null if not directly assigned and the defaulting behaviour is easely applicable
	/// </summary>
	/// <typeparam name="TKey">Key to locate an item. Ideally a string, as then the []-accessor is unambigious and can be used for retrieval. Other types can be retrieved by Get(TKey key) as well.</typeparam>
	/// <typeparam name="TValue">The objecttype that is put in collection and retrieved.</typeparam>
	[Serializable] public class KeyedCollection<TKey, TValue> : System.Collections.ObjectModel.KeyedCollection<TKey, TValue>, ISerializable where TValue : IIndexableObject<TKey>
	{
		/// <summary>
		/// Function to obtain the Key from provided Item
		/// </summary>
		protected override TKey GetKeyForItem(TValue item)
		{
			return item.KeyForItem;
		}

		#region - Construction and destruction -

		public KeyedCollection() : base()
		{
		}

		public KeyedCollection(IEqualityComparer<TKey> comparer) : base(comparer)
		{
		}

		public KeyedCollection(IEnumerable<TValue> InitialValues)
		{
			AddRange(InitialValues);
		}

		public KeyedCollection(IEnumerable<TValue> InitialValues, IEqualityComparer<TKey> comparer) : base(comparer)
		{
			AddRange(InitialValues);
		}

		public KeyedCollection(params TValue[] InitialValues)
		{
			AddRange(InitialValues);
		}
		#endregion

		#region - Public methods -

		public void AddRange(IEnumerable<TValue> items, bool CheckForDuplicates = false)
		{
			for (int i = 0; i < items.Count(); i++)
			{
				TValue item = items.ElementAt(i);
				if (CheckForDuplicates && this.Contains(item.KeyForItem))
					continue;
				Add(item);
			}
		}

		public virtual int IndexOf(TKey key)
		{
			if (Contains(key))
				return base.IndexOf(this[key]);
			return -1;
		}

		/// <summary>
		/// Gets a value associated with a given key. When the key is missing, the NotFound value is returned unless ExceptionIfNotFound is set
		/// </summary>
		public TValue Get(TKey key, bool ExceptionIfNotFound = true, TValue NotFound = default(TValue))
		{
			try
			{
				if (ExceptionIfNotFound || Contains(key))
					return base[key];
				return NotFound;
			}
			catch (Exception e)
			{
				if (ExceptionIfNotFound)
					throw e;
				return NotFound;
			}
		}

		/// <summary>
		/// Alternate way of getting a value or providing alternative value on failure.
		/// </summary>
		public TValue Get(TKey Key, TValue OnNullValue, bool AddOnNullValue = false)
		{
			try
			{
				if (!Contains(Key))
				{
					if (AddOnNullValue && !object.ReferenceEquals(OnNullValue, null))
						base.Add(OnNullValue);
					return OnNullValue;
				}
				return base[Key];
			}
			catch (Exception)
			{
				if (AddOnNullValue && !object.ReferenceEquals(OnNullValue, null))
					base.Add(OnNullValue);
				return OnNullValue;
			}
		}

		/// <summary>
		/// Gets a value associated with a given key, or if failing return default value. This accessor can never give exceptions
		/// </summary>
		public TValue this[TKey key, TValue NotFound]
		{
			get {
				return Get(key, false, NotFound);	// Never ExceptionIfNotFound if accessed like this
			}
		}

		public TValue ItemAt(int index, TValue OutOfRange = default(TValue))
		{
			if (index >= 0 && index < this.Count)
				return this[index];
			return OutOfRange;
		}
		#endregion

		#region - Implementation of ISerializable (custom persistance) -

		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("Items", this.Items, this.Items.GetType());
		}

		public KeyedCollection(SerializationInfo info, StreamingContext context)
		{
			AddRange((IList<TValue>)(info.GetValue("Items", this.Items.GetType())), false );
		}
		#endregion
	}
}
