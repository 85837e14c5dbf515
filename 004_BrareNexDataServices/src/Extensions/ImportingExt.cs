/*
 * Fills a DataSet or DataTable from XML held in a library File or in a string, by wrapping the
 * bytes in a MemoryStream and calling ReadXml.
 */
using System;
using System.Data;
using System.IO;
using System.Text;
using BrareNex.Libraries;

// ReSharper disable once CheckNamespace

namespace BrareNex.DataServices.Extensions
{
    public static class ImportingExt
    {
        public static void FromFile(this DataSet Source, BrareNex.Libraries.File File, XmlReadMode ReadMode = XmlReadMode.Auto)
        {
            MemoryStream ms = null;
            try
            {
                ms = new MemoryStream(File.GetContent());
                Source.ReadXml(ms, ReadMode);
            }
            catch (Exception ex) { throw ex; }
            finally
            {
                // The stream is closed whether or not reading succeeds.
                if (ms != null)
                {
                    ms.Close();
                }
                ms = null;
            }
        }
        public static void FromXmlString(this DataSet Source, string XmlContent, XmlReadMode ReadMode = XmlReadMode.Auto)
        {
            MemoryStream ms = null;
            try
            {
                // ReadXml reads raw bytes from the stream, so the string is first encoded as
                // UTF-8.
                ms = new MemoryStream(Encoding.UTF8.GetBytes(XmlContent));
                Source.ReadXml(ms, ReadMode);
            }
            catch (Exception ex) { throw ex; }
            finally
            {
                if (ms != null)
                {
                    ms.Close();
                }
                ms = null;
            }
        }

        /// <summary>
        /// Reads into the given table with DataTable.ReadXml, without a read mode.
        /// </summary>
        public static void FromXmlString(this DataTable Source, string XmlContent)
        {
            MemoryStream ms = null;
            try
            {
                ms = new MemoryStream(Encoding.UTF8.GetBytes(XmlContent));
                Source.ReadXml(ms);
            }
            catch (Exception) { throw; }
            finally
            {
                if (ms != null) ms.Close();
                ms = null;
            }
        }
    }
}
