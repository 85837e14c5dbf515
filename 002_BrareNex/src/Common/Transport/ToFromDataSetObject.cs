/*
 * Base for objects that convert to and from a DataSet and persist as XML files. Subclasses supply
 * ToDataSet and AddToDataSet. LoadFrom with a file name builds an empty schema with
 * ToDataSet(false), reads the XML into it and hands it to LoadFrom(DataSet). SaveTo writes
 * ToDataSet(true) to the file. The index and key overloads ignore their extra argument unless a
 * subclass overrides them.
 */
using BrareNex.Libraries;
using System;
using System.Data;
using System.IO;

namespace BrareNex.Common.Transport
{
    [Serializable]
    public abstract class ToFromDatasetObject
    {
        public abstract DataSet ToDataSet(bool WithData = true);
        public abstract void AddToDataSet(DataSet ds);

        public virtual void LoadFrom(DataSet ds) { }

        public virtual void LoadFrom(DataSet ds, int Index) {
            LoadFrom(ds);
        }

        public virtual void LoadFrom(DataSet ds, string Key)
        {
            LoadFrom(ds);
        }

        public virtual DataSet LoadFrom(string Filename)
        {
            try
            {
                if (!System.IO.File.Exists(Filename)) throw new FileNotFoundException();
                DataSet ds = ToDataSet(false);
                ds.ReadXml(Filename);
                LoadFrom(ds);
                return ds;
            }
            catch (Exception) { throw; }
        }

        public virtual void SaveTo(string Filename)
        {
            try
            {
                DataSet ds = ToDataSet(true);
                ds.WriteXml(Filename);
            }
            catch (Exception) { throw; }
        }
    }
}
