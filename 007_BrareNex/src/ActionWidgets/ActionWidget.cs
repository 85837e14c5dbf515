/*
 * Defines the base for runnable actions: a caller runs Execute, which checks IsValid, calls the
 * subclass's ExecuteTask and turns any thrown exception into a failed Result. Status lives in
 * shared state (IsRunning, LastStatus, dtmLastStatus, dtmLastExecuted), which Progress updates and
 * StatusText reads, while Progress also raises TaskProgress for listeners. A subclass either lets
 * Execute report start and finish, or sets ProgressHandled and calls Progress itself. ProcessTags
 * and ProcessWildcards expand time tags and file patterns in configured paths. ListTypes and
 * GetType give default instances of the known widgets.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Diagnostics;

using static BrareNex.Common.Extensions.Utils;
using static BrareNex.Common.Extensions.StringExt;
using static BrareNex.Libraries.CommonMod_Types;
using BrareNex.Libraries;

namespace BrareNex.ActionWidgets
{
    [Serializable]
    public class ActionWidget : IActionWidget, IIndexableObject<string>
    {
        public string TypeName { get { return GetType().Name; } }

        /// <summary>
        /// Defaults to -1, so KeyForItem of a fresh widget is "-1".
        /// </summary>
        public int ID { get; set; } = -1;
        public string Name { get; set; } = "";
        public bool ContinueOnFail { get; set; } = false;
        /// <summary>
        /// ExecuteFile reads this as seconds to wait for the program; 0 or less waits without
        /// limit.
        /// </summary>
        public int Timeout { get; set; } = 0;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        DateTime? dtmLastExecutedValue = null;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        DateTime? dtmLastStatusValue = null;

        public bool RunNow { get; set; } = false;
        public string CustomParameter { get; set; } = "";

        public bool IsRunning { get; set; } = false;

        public DateTime? dtmLastExecuted { get => dtmLastExecutedValue; set => dtmLastExecutedValue = value; }
        public DateTime? dtmLastStatus { get => dtmLastStatusValue; set => dtmLastStatusValue = value; }
        public string LastStatus { get; set; } = "Never Executed";

        /// <summary>
        /// A running flag wins over a pending RunNow, and both win over the stored status. That
        /// status gets its dtmLastStatus time in yyyy-MM-dd HH:mm form once dtmLastExecuted is set.
        /// </summary>
        public string StatusText()
        {
            if (IsRunning) return "Executing...";
            else if (RunNow) return "Waiting to Start...";

            if (dtmLastExecuted.HasValue) return $"{LastStatus} - {dtmLastStatus.Value.ToString("yyyy-MM-dd HH:mm")}";
            else return LastStatus;
        }

        /// <summary>
        /// Handlers are excluded from serialization, so a serialized copy of a widget carries no
        /// subscribers.
        /// </summary>
        [field: NonSerialized]
        public event TaskProgressDelegate TaskProgress;

        /// <summary>
        /// Records status before telling listeners, so StatusText is current even with no
        /// subscriber; e.g. Failed_Error with message "x" leaves LastStatus as "Failed Error:  x".
        /// IsRunning is true only for statuses strictly between Not_Running and Success in the
        /// enum's order. Returns the Cancel flag a handler may set on the Result, or false when
        /// nobody listens.
        /// </summary>
        protected virtual bool Progress(int Percent, string Message, TaskStatusEnum Status = TaskStatusEnum.Executing)
        {
            dtmLastStatus = DateTime.Now;
            LastStatus = Status.ToString().Replace("_", " ");
            IsRunning = (Status > TaskStatusEnum.Not_Running && Status < TaskStatusEnum.Success);

            if (!string.IsNullOrWhiteSpace(Message)) LastStatus += ":  " + Message;
            if (TaskProgress == null) return false;

            Result R = new Result(this, Status, Percent, Message);

            TaskProgress(this, R);
            return R.Cancel;
        }

        public virtual string LogDataItem() { return Name; }
        public virtual bool IsValid() { return false; }
        protected virtual NetworkCredential GetImpersonation() { return null; }
        protected virtual bool ProgressHandled { get => false; }

        public string KeyForItem { get => ID.ToString(); }

        /// <summary>
        /// IsRunning is cleared first, so a widget that fails validation never reads as running;
        /// only a valid widget reaches ExecuteTask.
        /// </summary>
        public virtual Result Execute()
        {
            IsRunning = false;
            if (IsValid())
            {
                IsRunning = true;
                if (!ProgressHandled) Progress(1, "", TaskStatusEnum.Starting);
                Result R;
                // An exception from ExecuteTask becomes a Failed_Error result carrying its
                // message, so this branch still returns a Result.
                try { R = ExecuteTask(); }
                catch (Exception ex) { R = new Result(this, TaskStatusEnum.Failed_Error, 0, ex.Message); }

                if (R.Status == TaskStatusEnum.Success)
                {
                    // Only a success moves dtmLastExecuted, so failures keep the time of the last
                    // good run.
                    dtmLastExecuted = DateTime.Now;
                    if (!ProgressHandled) Progress(100, "", R.Status);
                }
                else if (!ProgressHandled) Progress(100, R.Message, R.Status);


                IsRunning = false;
                return R;
            }
            else
            {
                // The invalid case reports 0 percent and returns Failed_Error without calling
                // ExecuteTask.
                if (!ProgressHandled) Progress(0, "Not Started:  Task not fully configured.", TaskStatusEnum.Failed_Error);
                return new Result(this, TaskStatusEnum.Failed_Error, 0, "Task not fully configured.");
            }
        }

        /// <summary>
        /// Base behaviour returns Not_Running; subclasses override it to do the real work.
        /// </summary>
        protected virtual Result ExecuteTask() { return new Result(this, TaskStatusEnum.Not_Running); }


        /// <summary>
        /// Each bracketed tag is replaced with part of the current local time, e.g. [dd] on day 5
        /// gives "05" while [d] gives "5", and [yy] keeps the last two digits of the year. Because
        /// the brackets are part of the match, [MM] does not match inside [MMM]. Untagged text and
        /// unknown tags pass through unchanged.
        /// </summary>
        protected string ProcessTags(string Source)
        {
            // One reading of the clock serves every tag, so the parts of a single string agree.
            var dtmNow = DateTime.Now;
            string[] strTags = new string[] { "yyyy", "yy", "MM", "MMM", "MMMM", "d", "dd", "ddd", "dddd", "HH", "hh", "mm", "ss" };
            Object[] objNewTags = new Object[] { dtmNow.Year, dtmNow.Year.ToString().Substring(2), dtmNow.ToString("MM"), dtmNow.ToString("MMM"), dtmNow.ToString("MMMM"), dtmNow.Day, dtmNow.ToString("dd"), dtmNow.ToString("ddd"), dtmNow.ToString("dddd"), dtmNow.ToString("HH"), dtmNow.ToString("hh"), dtmNow.ToString("mm"), dtmNow.ToString("ss") };
            string strNewText = Source;

            for (int i = 0; i < strTags.Length; i++)
            {
                string t = "[" + strTags[i] + "]";
                if (strNewText.Contains(t))
                {
                    strNewText = strNewText.Replace(t, objNewTags[i].ToString());
                }
            }

            return strNewText;
        }

        /// <summary>
        /// Each entry is tag-filled first. An existing file is kept as is; otherwise its folder
        /// part is searched with its name part as a pattern, e.g. C:\Logs\*.txt lists each .txt in
        /// C:\Logs. A missing folder or no match adds nothing, and overlapping entries can add the
        /// same path twice.
        /// </summary>
        protected List<string> ProcessWildcards(List<string> Source, bool SearchSubFolders = false)
        {
            List<string> lstPaths = new List<string>();

            for (int i = 0; i < Source.Count; i++)
            {
                string strPath = ProcessTags(Source[i]);
                if (System.IO.File.Exists(strPath)) lstPaths.Add(strPath);
                else
                {
                    string strFolder = Path.GetDirectoryName(strPath);
                    string strFile = Path.GetFileName(strPath);

                    // SearchSubFolders selects, through ToValue, whether subfolders are searched.
                    string[] strFiles = Directory.Exists(strFolder) ? Directory.GetFiles(strFolder, strFile, SearchSubFolders.ToValue(SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)) : new string[0];

                    if (strFiles.Length > 0) lstPaths.AddRange(strFiles);
                }
            }

            return lstPaths;
        }


        /// <summary>
        /// Builds new default instances on every call, so callers may change them without affecting
        /// later lists.
        /// </summary>
        public static List<ActionWidget> ListTypes()
        {
            List<ActionWidget> lst = new List<ActionWidget>();
            //Create default instances of ALL widgets for listing, etc
            lst.Add(new CompressToZip());
            lst.Add(new DeleteFiles());
            lst.Add(new DownloadFile());
            lst.Add(new ExecuteFile());
            lst.Add(new ExecuteSql());
            lst.Add(new ExtractZip());
            lst.Add(new FtpUpload());
            lst.Add(new SqlBackup());

            return lst;
        }

        /// <summary>
        /// Compares names case-insensitively and ignoring outer spaces, so " downloadfile " finds
        /// DownloadFile; no match returns null.
        /// </summary>
        public static ActionWidget GetType(string TypeName)
        {
            return ListTypes().FirstOrDefault(f => f.TypeName.ToLower().Trim() == TypeName.ToLower().Trim());
        }
    }
}
