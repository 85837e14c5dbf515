/*
 * Downloads one file from an FTP server, a web address or a web service into a local target path,
 * which is tag-filled through ProcessTags before use. It reports its own progress, so the base
 * Execute only wraps the returned Result. FTP with EnableSsl goes through NewFtpsWebClient; every
 * other case uses a plain WebClient with optional credentials.
 */
using BrareNex.Common.Extensions;

using System;
using System.Net;
using System.Net.Security;

using static BrareNex.Common.Extensions.Utils;
using static BrareNex.Common.Extensions.StringExt;
using BrareNex.DataServices;

namespace BrareNex.ActionWidgets
{
    [Serializable]
    public class DownloadFile : ActionWidget
    {
        public enum SourceEnum : byte
        {
            Ftp_Server = 0,
            Web_Url = 1,
            Web_Service = 2
        }

        /// <summary>
        /// True so that Execute leaves all progress reporting to ExecuteTask below.
        /// </summary>
        protected override bool ProgressHandled { get => true; }

        public SourceEnum Source { get; set; } = SourceEnum.Web_Url;
        public string Url { get; set; } = "";
        public string Username { get; set; } = "";
        public string Password { get; set; } = "";
        public string FtpFilename { get; set; } = "";
        public string TargetFilename { get; set; } = "";
        public bool EnableSsl { get; set; } = false;

        /// <summary>
        /// FTP additionally needs a username, password and remote file name; every source needs a
        /// URL and a target.
        /// </summary>
        public override bool IsValid()
        {
            if (Source == SourceEnum.Ftp_Server)
            {
                if (Username.IsEmpty() || Password.IsEmpty()) return false;
                if (FtpFilename.IsEmpty()) return false;
            }

            return !TargetFilename.IsEmpty() && !Url.IsEmpty();
        }

        public override string LogDataItem() { return Source.ToString().Replace("_", " ") + ":  " + Url; }

        protected override Result ExecuteTask()
        {
            // Starts as Starting and is switched to Success or Failed_Error before it is returned.
            Result RA = new Result(this, TaskStatusEnum.Starting);

            try
            {
                string strFilename = ProcessTags(TargetFilename);

                Progress(0, "Downloading File from " + Source + ":  " + Url, TaskStatusEnum.Starting);

                WebClient wc = null;
                // For FTP the server (tags filled) is the client's base; web sources use Url as stored.
                if (Source == SourceEnum.Ftp_Server && EnableSsl) wc = NewFtpsWebClient(ProcessTags(Url), Username, Password);
                else
                {
                    wc = new WebClient();
                    if (Source == SourceEnum.Ftp_Server) wc.BaseAddress = ProcessTags(Url).Trim().EndsWithAdd("/");
                    // Credentials go on only when a username is set; both strings are
                    // Unicode-normalized first.
                    if (Username != "") wc.Credentials = new NetworkCredential(Username.Normalize(), Password.Normalize());
                }

                using (wc)
                {
                    // For FTP the remote file name resolves against the server set as the client's base;
                    // a full ftp:// address is taken as it stands.
                    if(Source == SourceEnum.Ftp_Server) wc.DownloadFile(FtpFilename, strFilename);
                    else if (Source == SourceEnum.Web_Url) wc.DownloadFile(Url, strFilename);
                    else if(Source == SourceEnum.Web_Service) System.IO.File.WriteAllBytes(strFilename, wc.DownloadData(Url));

                    // Reaching this line means the chosen download returned without throwing.
                    RA.Message = "Downloaded to " + strFilename;
                    RA.Status = TaskStatusEnum.Success;

                    Progress(100, RA.Message, TaskStatusEnum.Success);
                }
            }
            catch (Exception ex)
            {
                // Any failure keeps the exception on the Result as well as its message.
                RA.Status = TaskStatusEnum.Failed_Error;
                RA.Exception = ex;
                RA.Message = ex.Message;

                Progress(100, RA.Message, TaskStatusEnum.Failed_Error);
            }

            return RA;
        }
    }
}
