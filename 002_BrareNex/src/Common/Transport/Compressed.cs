/*
 * Wraps a value for transport, either as it is or as compressed bytes, and Get returns the
 * original value in both cases. A DataTable or DataSet is prepared first: it gets default names if
 * unnamed and is set to XML remoting format when compressing, binary otherwise. A null value is
 * never compressed and leaves both stores unset.
 */
using BrareNex.Libraries.TransportObjects;
using System;
using System.Security.Permissions;
using System.Data;
using BrareNex.Common.Extensions;

namespace BrareNex.Common.Transport
{
    [Serializable]
    public class Compressed<T>
    {
        /// <summary>
        /// One Set call fills only one of oData and cData. Calling Set again in the other mode can
        /// leave both filled, and Get then prefers oData.
        /// </summary>
        private T oData = default(T);
        private byte[] cData = null;

        public bool HasValue { get { return cData != null || oData != null; } }
        public bool IsCompressed { get { return cData != null; } }


        public Compressed() { }
        public Compressed(T value, bool Compress = true) { Set(value, Compress); }

        public void Set(T value, bool Compress = true)
        {
            if (value == null) { Compress = false; }
            else if(value is DataTable)
            {
                DataTable dt = value as DataTable;
                dt.RemotingFormat = Compress ? SerializationFormat.Xml : SerializationFormat.Binary;
                if (dt.TableName.IsEmpty()) dt.TableName = "Table1";
                if (dt.DataSet != null)
                {
                    if (dt.DataSet.DataSetName.IsEmpty()) dt.DataSet.DataSetName = "DataSet1"; 
                }
            }
            else if (value is DataSet)
            {
                DataSet ds = value as DataSet;
                ds.RemotingFormat = Compress ? SerializationFormat.Xml : SerializationFormat.Binary;
                if (ds.DataSetName.IsEmpty()) ds.DataSetName = "DataSet1";
            }


            if (Compress) { cData = Compressor.Compress(value, 9); }
            else { oData = value; }
        }
        public T Get()
        {
            if (!HasValue) return default(T);
            if (oData != null) return oData;
            else return Compressor.Extract<T>(cData);
        }
    }
}
