/*
 * Writes one log entry per call to the destination chosen by LogTarget. The destinations are a SQL
 * Server table via a configurable INSERT template, standard output, a plain text file, an XML file
 * rewritten in full, or a comma- or tab-separated file. Message parts are joined with " | ", and
 * IsValid must pass before anything is written. File targets first move an oversized file to
 * ".bak". The LogResultEnum overload writes through the string overload, then throws on Error when
 * IsSilent is false. Settings come from properties or a DataRow.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;

using BrareNex.Common.Extensions;
using BrareNex.Libraries;

namespace BrareNex.Common
{
    public class LogWriter
    {
        #region [ Types ]
        /// <summary>
        /// The DataRow constructor converts the "Type" column straight to these byte values, so
        /// stored numbers must keep matching them.
        /// </summary>
        public enum LogTargetEnum : byte
        {
            None = 0,
            CSV_Comma = 1,
            CSV_Tab = 2,
            /// <summary>Plain text lines in LogFilename.</summary>
            TargetFile = 3,
            /// <summary>Plain text lines on standard output.</summary>
            ConsoleOutput = 4,
            XML_File = 5,
            SQL_Server = 10,
        }

        /// <summary>
        /// Information shares Info's value, so Result.ToString() for either may produce either
        /// name.
        /// </summary>
        public enum LogResultEnum : byte
        {
            Info = 0,
            Information = Info,
            Success = 10,
            Warning = 20,
            Error = 21,
        }
        #endregion[ Types ]
        //============================== Propertys ==============================//
        #region [ Propertys ]
        public string LogFilename { get; set; } = "";

        public LogTargetEnum LogTarget { get; set; } = LogTargetEnum.None;

        public string SqlConnectionString { get; set; } = "";
        public string SqlTableName { get; set; } = "";
        public string SqlFld_Date { get; set; } = "dtmLog";
        public string SqlFld_Result { get; set; } = "Result";
        /// <summary>Field on Row DataTables</summary>
        public string SqlFld_DataRecord { get; set; } = "DataRecord";
        public string SqlFld_Message { get; set; } = "Message";

        public string SqlInsert { get; set; } = "INSERT INTO [SqlTableName] ([SqlFld_Date], [SqlFld_Result], [SqlFld_Message], [SqlFld_DataRecord]) VALUES (GETDATE(), @Result, @Message, @Data)";

        /// <summary>
        /// Threshold in kilobytes via integer division; 0 disables rotation. Example: at 10000, a
        /// 10,241,023-byte file gives 10000 and is kept, while 10,241,024 bytes gives 10001 and is
        /// rotated.
        /// </summary>
        public int MaxFileSize { get; set; } = 10000;
        #endregion[ Propertys ]
        //============================== Methods ==============================//
        #region [ Methods ]
        public bool IsSilent { get; set; } = true;
        /// <summary>
        /// ConsoleOutput needs no settings. Every other target passes if either a filename or both
        /// SQL settings are present; the setting is not matched to the target.
        /// </summary>
        public bool IsValid() { return (LogTarget != LogTargetEnum.None && (LogTarget == LogTargetEnum.ConsoleOutput || LogFilename != "" || (SqlConnectionString != "" && SqlTableName != ""))); }

        public LogWriter() { }

        /// <summary>
        /// Every column read here must exist or the DataRow indexer throws. A DBNull Type fails
        /// Convert.ToByte. DBNull text columns become empty strings, except SqlFld_DataRecord,
        /// which keeps its default.
        /// </summary>
        public LogWriter(DataRow Row)
        {
            LogTarget = (LogTargetEnum)Convert.ToByte(Row["Type"]);
            LogFilename = Row["LogFilename"].ToString();
            SqlConnectionString = Row["SqlConnectionString"].ToString();
            SqlTableName = Row["SqlTableName"].ToString();
            SqlFld_Date = Row["SqlFld_Date"].ToString();
            SqlFld_Result = Row["SqlFld_Result"].ToString();
            SqlFld_Message = Row["SqlFld_Message"].ToString();
            if (!Convert.IsDBNull(Row["SqlFld_DataRecord"])) { SqlFld_DataRecord = Row["SqlFld_DataRecord"].ToString(); }
            SqlInsert = Row["SqlInsert"].ToString();
        }

        //1. Silently log data:
        public virtual void Write(string Result, string DataRecord, params string[] MessageValues)
        {
            // The joined message is what reaches every target. With no message values it is empty.
            string Msg = String.Join(" | ", MessageValues);

            if (LogTarget == LogTargetEnum.None)
            {

            }
            else if (IsValid())
            {
                #region SQL
                // The connection is disposed when the using block ends. Open and insert errors
                // propagate to the caller.
                if (LogTarget == LogTargetEnum.SQL_Server)
                {
                    using (SqlConnection Con = new SqlConnection(SqlConnectionString))
                    {
                        SqlCommand LogCmd = Con.CreateCommand();
                        LogCmd.CommandText = SqlInsert.Replace("[SqlTableName]", SqlTableName)
                                                      .Replace("[SqlFld_Date]", SqlFld_Date)
                                                      .Replace("[SqlFld_Result]", SqlFld_Result)
                                                      .Replace("[SqlFld_Message]", SqlFld_Message)
                                                      .Replace("[SqlFld_DataRecord]", SqlFld_DataRecord);

                        LogCmd.Parameters.Add("@Result", SqlDbType.VarChar).Value = (object)Result ?? DBNull.Value;
                        LogCmd.Parameters.Add("@Message", SqlDbType.VarChar).Value = Msg;
                        // This checks the template, not the substituted command text, so a custom
                        // template without the token gets no @Data parameter.
                        if (SqlInsert.Contains("[SqlFld_DataRecord]"))
                        {
                            LogCmd.Parameters.Add("@Data", SqlDbType.VarChar).Value = (object)DataRecord ?? DBNull.Value;
                        }
                        Con.Open();
                        LogCmd.ExecuteNonQuery();
                    }
                }
                #endregion[ SQL ]
                else if (LogTarget == LogTargetEnum.ConsoleOutput)
                {
                    Console.WriteLine(PlainLine(Result, DataRecord, Msg));
                }
                else
                {
                    // A blank or whitespace-only filename writes nothing for the file targets.
                    if (LogFilename.Trim() != "")
                    {
                        // Rotation runs before writing, so the entry goes into a fresh file once
                        // the old one is moved.
                        CheckLogFileSize();

                        if (LogTarget == LogTargetEnum.TargetFile)
                        {
                            System.IO.File.AppendAllLines(LogFilename, new[] { PlainLine(Result, DataRecord, Msg) });
                        }
                        else if (LogTarget == LogTargetEnum.XML_File)
                        {
                            // The whole file is loaded and rewritten on every call, so cost grows
                            // with the log size. The table name and columns must stay as they are
                            // for ReadXml to read earlier entries back.
                            DataTable dt = new DataTable("BrareNex.DataManager.Log");

                            dt.Columns.Add("dtmLogged", typeof(DateTime));
                            dt.Columns.Add("Result", typeof(string));
                            dt.Columns.Add("DataRecord", typeof(string));
                            dt.Columns.Add("Message", typeof(string));

                            if (System.IO.File.Exists(LogFilename))
                            {
                                dt.ReadXml(LogFilename);
                            }
                            dt.Rows.Add(DateTime.Now, Result, DataRecord, Msg);

                            dt.WriteXml(LogFilename);
                        }
                        else if (LogTarget.IsIn(LogTargetEnum.CSV_Tab, LogTargetEnum.CSV_Comma))
                        {
                            string sep = (LogTarget == LogTargetEnum.CSV_Tab) ? "\t" : ",";
                            List<string> Output = new List<string>();

                            // The header is written only when the file does not exist, which
                            // includes right after a rotation.
                            if (!System.IO.File.Exists(LogFilename))
                            {
                                /* ^- header row */
                                Output.Add(String.Format("Date / Time{0}Result{0}Data{0}Message", sep));
                            }
                            // Only the message has the separator stripped. A separator inside
                            // Result or DataRecord still shifts the columns.
                            Output.Add(String.Format("{1}{0}{2}{0}{3}{0}{4}",
                                                sep,
                                                DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"),
                                                Result,
                                                DataRecord,
                                                Msg.Replace(sep, "")
                                                ));
                            System.IO.File.AppendAllLines(LogFilename, Output);
                        }
                    }
                }
            }
        }

        //2. Do we want it noisily?
        public virtual void Write(LogResultEnum Result, string DataRecord, params string[] MessageValues)
        {
            // Joined here only for the exception text; the write below joins the values itself.
            string Msg = String.Join(" | ", MessageValues);

            // The entry is written before any throw, so an Error is logged even when the exception
            // follows.
            Write(Result.ToString(), DataRecord, MessageValues);

            // Only Error throws. Warning and the other results never do, whatever IsSilent says.
            if (!IsSilent && Result == LogResultEnum.Error) { throw new Exception(Msg); }
        }

        /// <summary>
        /// Tab-separated timestamp, result, record and message, shared by the console and text file
        /// targets.
        /// </summary>
        private static string PlainLine(string Result, string DataRecord, string Msg)
        {
            return String.Format("{0:yyyy-MM-dd HH:mm:ss}\t{1}\t{2}\t{3}", DateTime.Now, Result, DataRecord, Msg);
        }

        private void CheckLogFileSize()
        {
            if (System.IO.File.Exists(LogFilename) && MaxFileSize > 0)
            {
                FileInfo fi = new FileInfo(LogFilename);
                if (((fi.Length / 1024) > MaxFileSize))
                {
                    try
                    {
                        // Any earlier backup is deleted first, so at most one .bak file is kept.
                        // Failures to delete or move are ignored, and logging then continues into
                        // the oversized file.
                        if (System.IO.File.Exists(LogFilename + ".bak")) { System.IO.File.Delete(LogFilename + ".bak"); }
                        System.IO.File.Move(LogFilename, LogFilename + ".bak");
                    }
                    catch (Exception) { }
                }
            }
        }
        #endregion[ Methods ]
    }
}
