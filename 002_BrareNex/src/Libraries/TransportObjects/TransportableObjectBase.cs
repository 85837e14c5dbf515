/*
 * Old API names are kept working by subclassing the BrareNex.Common.Transport types and forwarding
 * each legacy member to its new counterpart, with no state of their own. CompressibleObject is the
 * common wrapper: TransportableObjectBase and both ReturnedData classes use it in
 * ToCompressibleObject to wrap themselves. ReturnedData<T> only adds a typed view of EntityObj
 * over the object-typed base.
 */
using BrareNex.Common.Transport;
using System;

namespace BrareNex.Libraries.TransportObjects
{
    [Serializable]
    [ObsoleteAttribute("Legacy class.  Use BrareNex.Common.Transport.Wrapper class instead.")]
    public class TransportableObjectBase<T> : BrareNex.Common.Transport.Wrapper<T>
    {
        /// <summary>
        /// Both arguments default to default(T) and go unchanged to the Wrapper base constructor.
        /// </summary>
        public TransportableObjectBase(T Obj = default(T), T ParentObj = default(T)) : base(Obj, ParentObj) { }

        /// <summary>
        /// Wraps this same instance; Compress is passed through, so callers get compression unless
        /// they pass false.
        /// </summary>
        public CompressibleObject<TransportableObjectBase<T>> ToCompressibleObject(bool Compress = true) =>
            new CompressibleObject<TransportableObjectBase<T>>(this, Compress);
    }

    [Serializable]
    [ObsoleteAttribute("Legacy class.  Use BrareNex.Common.Transport.Compressed class instead.")]
    public class CompressibleObject<T> : BrareNex.Common.Transport.Compressed<T>
    {
        public CompressibleObject() : base() { }                // Empty constructor for serializer
        public CompressibleObject(T Obj, bool Compress = true) : base(Obj, Compress) { }

        /// <summary>
        /// SetValue and GetValue forward straight to Set and Get, so old and new callers see the
        /// same stored value.
        /// </summary>
        public void SetValue(T Obj, bool Compress = true) => Set(Obj, Compress);
        public T GetValue() => Get();

        // Compatibility for legacy usage...
        public bool UseCompression => IsCompressed;
    }


    [Serializable]
    [ObsoleteAttribute("Legacy class.  Use BrareNex.Common.Transport.LookupRequest class instead.")]
    public class LookupRequestBase : BrareNex.Common.Transport.LookupRequest
    {
        /// <summary>
        /// Legacy support only.  Use base.Filter instead.
        /// </summary>
        public string CustomFilter { get => Filter; set => Filter = value; }
        /// <summary>
        /// Legacy support only.  Use base.SortOrder instead.
        /// </summary>
        public string CustomSort { get => SortOrder; set => SortOrder = value; }
        /// <summary>
        /// TableInfo may be left null and is handed to ToInlineSQL as is.
        /// </summary>
        [ObsoleteAttribute("Use base table and ToInlineSQL() instead")]
        public string GenerateSelectSQL(BrareNex.Libraries.ServerObjects.DatabaseTable TableInfo = null) => ToInlineSQL(TableInfo);
    }

    [Serializable]
    [ObsoleteAttribute("Legacy class.  Use BrareNex.Common.Transport.ItemRequest class instead.")]
    public class RequestObjectBase : BrareNex.Common.Transport.ItemRequest
    {
        /// <summary>
        /// These aliases have no storage of their own: reading or writing them reads or writes
        /// RetrieveLookups and RetrieveRelated.
        /// </summary>
        public bool RetrieveLookupData { get => RetrieveLookups; set => RetrieveLookups = value; }
        public bool IncludeRelatedData { get => RetrieveRelated; set => RetrieveRelated = value; }
        /// <summary>
        /// The -1 defaults for item, parent and user ID go unchanged to the ItemRequest
        /// constructor.
        /// </summary>
        public RequestObjectBase(long ItemID = -1, long mParentID = -1, int UserID = -1) : base(ItemID, mParentID, UserID) { }
    }

    [Serializable]
    [ObsoleteAttribute("Legacy class.  Use BrareNex.Common.Transport.ReturnedData<> class instead.")]
    public class ReturnedData : BrareNex.Common.Transport.ReturnedData<object>
    {
        public ReturnedData() : base() { }
        public ReturnedData(object Obj, System.Data.DataTable Tbl) : base(Obj, Tbl) { }
        public CompressibleObject<ReturnedData> ToCompressibleObject(bool Compress = true) =>
            new CompressibleObject<ReturnedData>(this, Compress);
    }



    [Serializable]
    [ObsoleteAttribute("Legacy class.  Use BrareNex.Common.Transport.ReturnedData<> class instead.")]
    public class ReturnedData<T> : ReturnedData
    {
        public ReturnedData() : base() { }
        public ReturnedData(T Obj, System.Data.DataTable Tbl) : base(Obj, Tbl) { }
        /// <summary>
        /// The new property hides the base one; the getter casts with (T), so a value set through a
        /// plain ReturnedData reference that is not a T makes the read throw an
        /// InvalidCastException.
        /// </summary>
        public new T EntityObj
        {
            get
            {
                return (T)base.EntityObj;
            }
            set
            {
                base.EntityObj = value;
            }
        }
        /// <summary>
        /// Hides the base method so the wrapper is typed as ReturnedData&lt;T&gt;; a call through a
        /// ReturnedData reference still gets the base version.
        /// </summary>
        public new CompressibleObject<ReturnedData<T>> ToCompressibleObject(bool Compress = true) =>
            new CompressibleObject<ReturnedData<T>>(this, Compress);
    }
 
}
