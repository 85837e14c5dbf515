/*
 * Uploads the files matched by Files into one folder on an FTP server, one request per file, with
 * each file keeping its own name. ExecuteTask builds the target URI from Url and TargetFilename
 * after tag processing and reports progress for each file. On a failure it either stops or, with
 * IgnoreErrors set, counts the failure and carries on. An exception that reaches the outer catch
 * becomes a failed Result instead of being thrown.
 */
using BrareNex;
using BrareNex.Common.Extensions;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;

namespace BrareNex.ActionWidgets
{
    /// <summary>
    /// Action Widget that uploads 1 to n files to a folder on an ftp server.
    /// </summary>
    [Serializable]
    public class FtpUpload : ActionWidget
    {
        /// <summary>
        /// This widget reports its own progress steps.
        /// </summary>
        protected override bool ProgressHandled => true;

        /// <summary>
        /// These are local paths or wildcard patterns, expanded by ProcessWildcards at run time
        /// together with SearchSubFolders.
        /// </summary>
        public List<string> Files { get; set; } = new List<string>();
        public string Url { get; set; } = "";
        public string Username { get; set; } = "";
        public string Password { get; set; } = "";
        /// <summary>
        /// The folder on the server the files go to, e.g. /Data/Files.
        /// </summary>
        public string TargetFilename { get; set; } = "";
        public bool SearchSubFolders { get; set; } = false;
        public bool IgnoreErrors { get; set; } = false;
        public bool PassiveMode { get; set; } = false;
        /// <summary>
        /// EnableSsl makes each request use FTP over TLS, and PassiveMode is passed to UsePassive.
        /// </summary>
        public bool EnableSsl { get; set; } = false;
        public FtpUpload() { }

        public override bool IsValid()
        {
            // A username and password are required, so empty credentials are rejected;
            // TargetFilename may stay empty, which means the server root.
            return Files.Count > 0 && !Url.IsEmpty() && !Username.IsEmpty() && !Password.IsEmpty();
        }

        protected override Result ExecuteTask()
        {
            try
            {
                // A server given without a scheme is taken as ftp://server.
                string strServer = ProcessTags(Url).TrimEnd('/');
                if (!strServer.Contains("://")) strServer = "ftp://" + strServer;
                string strFolder = ProcessTags(TargetFilename).Replace("\\", "/").Trim('/');
                string strTarget = strServer + "/" + (strFolder.IsEmpty() ? "" : strFolder + "/");

                Progress(0, "Uploading Files to " + strTarget, TaskStatusEnum.Starting);
                List<string> FilesToUpload = ProcessWildcards(Files, SearchSubFolders);
                int Failed = 0;
                for (int i = 0; i < FilesToUpload.Count; i++)
                {
                    // Dividing by Count + 2 keeps the per-file steps below 100: with 3 files they
                    // report 20, 40 and 60, leaving 100 for the final message.
                    Progress((i + 1) * 100 / (FilesToUpload.Count + 2), "Uploading File [" + FilesToUpload[i] + "]", TaskStatusEnum.Executing);
                    try
                    {
                        // Only the file name is kept, not the local folder.
                        Upload(FilesToUpload[i], strTarget + Path.GetFileName(FilesToUpload[i]));
                    }
                    catch (Exception ex)
                    {
                        // With IgnoreErrors set, a failed file is reported and the rest still go.
                        if (!IgnoreErrors) throw;
                        Failed++;
                        Progress((i + 1) * 100 / (FilesToUpload.Count + 2), "Failed to upload [" + FilesToUpload[i] + "]:  " + ex.Message, TaskStatusEnum.Executing);
                    }
                }

                // With 5 files and 2 failures this reads "3 of 5 Files Uploaded"; the status is
                // Success whatever Failed is.
                string strMessage = $"{FilesToUpload.Count - Failed} of {FilesToUpload.Count} Files Uploaded to {strTarget}";
                Progress(100, strMessage, TaskStatusEnum.Success);
                return new Result(this, TaskStatusEnum.Success, 100, strMessage);
            }
            catch (Exception ex)
            {
                // This is reached when IgnoreErrors is off and a file fails, or when building the
                // target or expanding the wildcards throws; any remaining files are not sent.
                Progress(100, ex.Message, TaskStatusEnum.Failed_Error);
                return new Result(this, ex, 100);
            }
        }

        private void Upload(string LocalFile, string RemoteUri)
        {
            FtpWebRequest req = (FtpWebRequest)WebRequest.Create(RemoteUri);
            req.Method = WebRequestMethods.Ftp.UploadFile;
            // Normalize turns the credentials into Unicode form C before they are sent.
            req.Credentials = new NetworkCredential(Username.Normalize(), Password.Normalize());
            req.UsePassive = PassiveMode;
            req.EnableSsl = EnableSsl;
            // Binary mode sends the bytes unchanged, with no line-ending conversion.
            req.UseBinary = true;

            using (FileStream fs = System.IO.File.OpenRead(LocalFile))
            using (Stream rs = req.GetRequestStream())
            {
                fs.CopyTo(rs);
            }
            // The request stream is closed before this call; GetResponse completes the transfer
            // and throws a WebException if the server rejects it. The response body is not read.
            using (FtpWebResponse resp = (FtpWebResponse)req.GetResponse()) { }
        }
    }
}
