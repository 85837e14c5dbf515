using C1.C1Zip;
using BrareNex.Common.Extensions;
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;

namespace BrareNex.Common
{
    /// <summary>
    /// Class to handle value data compression using C1Zip
    /// </summary>
    public class Compressor
    {
        private CompressionLevelEnum c1Level = CompressionLevelEnum.BestCompression;

        /// <summary>
        /// Initializes a new instance of the <see cref="Compressor"/> class.
        /// </summary>
        /// <param name="Level">Valid C1Zip compression level value only. Can be 0, 1 or 9, with 9 representing max. compression</param>
        public Compressor(int Level = 9)
        {
            if (Level.IsIn(0, 1, 9))
            {
                c1Level = (CompressionLevelEnum)Level;
            }
            else
            {
                c1Level = CompressionLevelEnum.DefaultCompression;
            }
        }

        /// <summary>
        /// Gets the recommended compression level.
        /// </summary>
        /// <param name="FilenameOrExt">The file name to check and recommend a compression level. e.g. Zip files recommends 0 because they are pre compressed and will result in a larger output, while XML and Text results in high compression ratio</param>
        /// <returns>An integer to feed to the ctor call which represents to C1Zip compression level</returns>
        public static int RecommendedLevel(string FilenameOrExt)
        {
            FilenameOrExt = FilenameOrExt.Trim().ToLower();

            var exts = new List<string> { "zip", "rar", "7z", "arj", "xlsx", "docx", "pptx", "cab", "lzh", "arc", "zipx", "mp4" };
            if (exts.Count(f => FilenameOrExt.EndsWith(f)) > 0)
            {
                return 0;
            }
            else
            {
                return 9;
            }
        }

        /// <summary>
        /// Converts a given Int valid value to a C1Zip compression level enumeration value
        /// </summary>
        /// <param name="Level"></param>
        /// <returns></returns>
        internal static CompressionLevelEnum C1ZipLevel(int Level)
        {
            if (Level.IsIn(0, 1, 9))
            {
                return (CompressionLevelEnum)Level;
            }
            else
            {
                return CompressionLevelEnum.DefaultCompression;
            }
        }


        /// <summary>
        /// Method to compress a given serializable object and return the compressed bytes.
        /// </summary>
        /// <param name="value">The object value to compress.</param>
        /// <param name="Level">The compression level to use. See ctor on compression level values</param>
        /// <returns>An array of bytes representing the compressed object data</returns>
        public static byte[] Compress(object value, int Level = 9)
        {
            if (value == null)
                return (null);

            MemoryStream ms = new MemoryStream();
            BinaryFormatter f = new BinaryFormatter();
            C1ZStreamWriter ctx = null;

            try
            {
                ctx = new C1ZStreamWriter(ms, C1ZipLevel(Level));
                f.Serialize(ctx, value);
                ctx.Close();
                ctx = null;
                return ms.ToArray();
            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                if (ctx != null)
                    ctx.Close();
                else
                    ms.Close();
                ctx = null;
                f = null;
                ms = null;
            }
        }

        /// <summary>
        /// Compresses the specified value to the a file.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <param name="ToFilename">To filename.</param>
        /// <param name="Level">The level.</param>
        public static void Compress(object value, string ToFilename, int Level = 9)
        {
            if (value == null)
                return;

            if (!value.GetType().IsSerializable)
            {
                throw new ArgumentException("The type must be serializable.", nameof(value));
            }

            FileStream ms = null;
            BinaryFormatter f = new BinaryFormatter();
            C1ZStreamWriter ctx = null;
            try
            {
                ms = new FileStream(ToFilename, FileMode.Create);
                ctx = new C1ZStreamWriter(ms, C1ZipLevel(Level));
                f.Serialize(ctx, value);
            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                if (ctx != null)
                    ctx.Close();
                else
                    ms?.Close();
                ctx = null;
                f = null;
                ms = null;
            }
        }

        /// <summary>
        /// Extracts an object from a compressed byte array.
        /// </summary>
        /// <typeparam name="T">The expected type of the object in the compressed bytes</typeparam>
        /// <param name="cData">The compressed data bytes as returned by a conversion process</param>
        /// <returns>An extracted object of the expected type</returns>
        public static T Extract<T>(byte[] cData)
        {
            if (cData == null)
                return (default(T));

            MemoryStream ms = null;
            BinaryFormatter f = new BinaryFormatter();
            C1ZStreamReader ctx = null;
            try
            {
                ms = new MemoryStream(cData);
                ctx = new C1ZStreamReader(ms);
                return (T)f.Deserialize(ctx);
            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                if (ctx != null)
                    ctx.Close();
                ctx = null;
                ms = null;
                f = null;
            }
        }

        /// <summary>
        /// Extracts the specified object data from a compressed file.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="FromFilename">Filename to extract the data from.</param>
        /// <returns></returns>
        public static T Extract<T>(string FromFilename)
        {
            if (!File.Exists(FromFilename))
                return default(T);

            FileStream ms = null;
            BinaryFormatter f = new BinaryFormatter();
            C1ZStreamReader ctx = null;
            try
            {
                ms = new FileStream(FromFilename, FileMode.Open, FileAccess.Read, FileShare.Read);
                ctx = new C1ZStreamReader(ms);
                return (T)f.Deserialize(ctx);
            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                if (ctx != null)
                    ctx.Close();
                ctx = null;
                ms = null;
                f = null;
            }
        }

        #region Original Methods

        /// <summary>
        /// Serializes an object.
        /// </summary>
        /// <param name="value">A serializable value</param>
        /// <returns>An array of Byte values representing the serialized versions of value</returns>
        /// <exception cref="System.ArgumentException">value is not serializable</exception>
        public static byte[] Serialize(object value)
        {
            if (value == null)
                return null;

            if (!value.GetType().IsSerializable)
            {
                throw new ArgumentException("The type must be serializable.", "Source");
            }
            var bf = new BinaryFormatter();
            using (var ms = new MemoryStream())
            {
                bf.Serialize(ms, value);
                return ms.ToArray();
            }
        }

        /// <summary>
        /// Deserializes an object.
        /// </summary>
        /// <typeparam name="T">The type of the deserialized value</typeparam>
        /// <param name="value">An array of bytes of an object constructed by the Serialize method.</param>
        /// <returns>An instance of T resulting from the deserialization of value.</returns>
        public static T Deserialize<T>(byte[] value)
        {
            if (value == null)
            {
                return default(T);
            }
            var bf = new BinaryFormatter();
            using (var ms = new MemoryStream(value))
            {
                return (T)bf.Deserialize(ms);
            }
        }

        /// <summary>
        /// Copies an instance of a serializable object.
        /// Uses the binary serializer to copy a serializable object.
        /// </summary>
        /// <typeparam name="T">The type of the object</typeparam>
        /// <param name="Source">Instance of a serializable object.</param>
        /// <returns>A copy of the object.</returns>
        /// <exception cref="System.ArgumentException">Source is not serializable</exception>
        public static T Copy<T>(T Source)
        {
            if (Source == null)
            {
                return default(T);
            }
            if (!Source.GetType().IsSerializable)
            {
                throw new ArgumentException("The type must be serializable.", nameof(Source));
            }
            var f = new BinaryFormatter();
            using (var ms = new MemoryStream())
            {
                f.Serialize(ms, Source);
                ms.Seek(0, System.IO.SeekOrigin.Begin);
                return (T)f.Deserialize(ms);
            }
        }
        #endregion Original Methods

        #region Compression of strings

        /// <summary>
        /// Compresses the string.
        /// </summary>
        /// <param name="Value">The value.</param>
        /// <returns></returns>
        public static byte[] CompressString(string Value)
        {
            using (MemoryStream outStream = new MemoryStream())
            {
                using (C1ZStreamWriter GZip = new C1ZStreamWriter(outStream, CompressionLevelEnum.BestCompression))
                {
                    using (var test = new StreamWriter(GZip))
                    {
                        test.Write(Value);
                        test.Flush();
                    }

                    GZip.Close();
                }
                return outStream.ToArray();
            }
        }

        /// <summary>
        /// Extracts the string.
        /// </summary>
        /// <param name="Data">The data.</param>
        /// <returns></returns>
        public static string ExtractString(byte[] Data)
        {
            using (MemoryStream compressedFileStream = new MemoryStream(Data))
            {
                using (C1ZStreamReader compressionStream = new C1ZStreamReader(compressedFileStream))
                {
                    using (var test = new StreamReader(compressionStream))
                    {
                        return test.ReadToEnd();
                    }
                }
            }
        }

        #endregion Compression of strings
    }
}
