using System;
using System.Data;
using System.Data.Common;
using System.Collections.Generic;
using System.Security.Cryptography;
using BrareNex.Libraries;


namespace BrareNex.DataServices
{
    //--------------------------------------------------------------------------------------------
    //This is the default Factory DataSourceBase type class, Thse are the base properties/methods
    //needed by all the provider classes of this group in the derrived classes. Any additional
    //methods needed for the provider subcopies will need to be included there
    //--------------------------------------------------------------------------------------------
    public abstract class DataSourceBase
    {

        /// <summary>
        /// Settings this provider reads when the parameterless overloads are called; it is set once
        /// by the constructor.
        /// </summary>
        internal BrareNex.Libraries.dbConnectionBase Connection = null;


        #region Properties

        /// <summary>
        /// Passed on to providers as a timeout value; it defaults to 200 when not set.
        /// </summary>
        public int Timeout
        {
            get;
            set;
        } = 200;

        /// <summary>
        /// This allows the provider driver state that we want to allow user to browse for a filetype ot connection for
        /// by default we want to never have aufilter so that they will be able to see all files with any extension. 
        /// we otherwise offer a standard OpenFileDialog filter convention such as "CSV Files (*.csv)|*.csv|All files (*.*)|*.*"
        /// </summary>
        public virtual string FileFilter
        {
            get;
        } = "All Files|*.*";

        #endregion

        //===================================================================================
        //Constructor and Constructor support Functions
        //===================================================================================
        #region Constructor and Constructor support methods

        public DataSourceBase(BrareNex.Libraries.dbConnectionBase cnSrc)
        {
            Connection = cnSrc;
        }
        #endregion

        #region DataTable, DataSet and Source Methods

        /// <summary>
        /// Works on the connection given at construction, so derived classes only implement the
        /// overload that takes a source.
        /// </summary>
        public DataTable GetDataTable()
        {
            return GetDataTable(Connection);
        }

        public DataSet GetDataSet()
        {
            return GetDataSet(Connection);
        }

        //Abstract Methods
        public abstract DataTable GetDataTable(BrareNex.Libraries.dbConnectionBase Source);
        public abstract DataSet GetDataSet(BrareNex.Libraries.dbConnectionBase Source);

        /// <summary>
        /// Returns one entry per table in the DataSet, in table order, and nothing when the DataSet
        /// has no tables.
        /// </summary>
        public virtual List<string> ListDataSources(BrareNex.Libraries.dbConnectionBase Source)
        {
            var ds = GetDataSet(Source);
            var lst = new List<string>();

            for (var i = 0; i <= ds.Tables.Count - 1; i++)
            {
                lst.Add(ds.Tables[i].TableName);
            }
            return lst;
        }

    public List<string> ListDataSources()
        {
            return ListDataSources(Connection);
        }

        /// <summary>
        /// The names come from the columns of the DataTable, so the provider loads the data in
        /// order to list its fields.
        /// </summary>
        public virtual List<string> ListFieldNames(BrareNex.Libraries.dbConnectionBase Source)
        {
            var lst = new List<string>();
            var dt = GetDataTable(Source);

            for (var i = 0; i <= dt.Columns.Count - 1; i++)
            {
                lst.Add(dt.Columns[i].ColumnName);
            }
            return lst;
        }

        #endregion


        #region Connection Objects and Methods
        /// <summary>
        /// Returns null by default, and TestConnection then treats ConnectionString as a file path.
        /// Providers that open a real database connection override this.
        /// </summary>
        public virtual DbConnection CreateConnection(BrareNex.Libraries.dbConnectionBase Source)
        {
            return null;
        }

        public DbConnection CreateConnection()
        {
            return CreateConnection(Connection);
        }


        /// <summary>
        /// When CreateConnection gives null, the source is checked as a file. It must exist and be
        /// at least 10 bytes long. Any failure is rethrown only when ThrowException is true;
        /// otherwise the method returns false.
        /// </summary>
        public virtual bool TestConnection(BrareNex.Libraries.dbConnectionBase Source, bool ThrowException = true)
        {
            DbConnection cn = null;
            try
            {
                cn = CreateConnection(Source);
                if (cn!=null)
                {
                    cn.Open();
                    return true;
                } //if there is no connection, its possibly file
                else
                {
                    if (!System.IO.File.Exists(Source.ConnectionString))
                    {
                        throw new System.IO.FileNotFoundException();
                    } else
                    {
                        var f = new System.IO.FileInfo(Source.ConnectionString);
                        // Files under 10 bytes count as empty, since they cannot hold a useful
                        // header and data row.
                        if (f.Length < 10)
                        {
                            throw new Exception("File is empty or contains no data");
                        }
                    }

                      return true;
                }
            } catch (Exception ex)
            {
                if (ThrowException)
                {
                    // This rethrows the same exception object, so the stack trace restarts here.
                    throw ex;
                }
                return false;
            } 
            finally {
                // The connection is closed only when Open succeeded, so a failed test never leaves
                // a connection open.
                if (cn != null)
                {
                    if (cn.State == ConnectionState.Open)
                    {
                        cn.Close();
                    }
                }
                cn = null;
            }
        }

        public bool TestConnection(bool ThrowException = true)
        {
            return TestConnection(Connection, ThrowException);
        }

        #endregion


    }
}
