/*
 * Pulls one named entry out of a zip archive, opened with an optional password, and saves it to a
 * target file, with all three paths tag-filled through ProcessTags. It reports its own progress
 * and turns any exception into a failed Result.
 */
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using System;
using static BrareNex.Common.Extensions.StringExt;

namespace BrareNex.ActionWidgets
{
    [Serializable]
    public class ExtractZip : ActionWidget
    {
        protected override bool ProgressHandled { get => true; }

        public string ZipFilename { get; set; } = "";
        public string Password { get; set; } = "";
        public string FileToExtract { get; set; } = "";
        public string TargetFilename { get; set; } = "";

        public override bool IsValid()
        {
            // The archive must already exist after tag expansion; the entry and target are only
            // checked for being non-empty.
            if (ZipFilename.IsEmpty() || !System.IO.File.Exists(ProcessTags(ZipFilename))) return false;
            else if (FileToExtract.IsEmpty()) return false;
            else if (TargetFilename.IsEmpty()) return false;

            return true;
        }

        protected override Result ExecuteTask()
        {
            try
            {
                string strZipPath = ProcessTags(ZipFilename);
                Progress(0, "Opening Archive - " + strZipPath, TaskStatusEnum.Starting);
                // Password is passed as stored, without tag expansion.
                ZipFile zf = new ZipFile(strZipPath, false) { Password = Password};

                string strExtractFile = ProcessTags(FileToExtract);
                Progress(2, "Extracting File [" + strExtractFile + "]", TaskStatusEnum.Executing);

                string strSavePath = ProcessTags(TargetFilename);

                // Whatever GetFile throws lands in the catch below as Failed_Error.
                zf.GetFile(strExtractFile, strSavePath);

                Progress(100, "Saved to [" + strSavePath + "]", TaskStatusEnum.Success);
                return new Result(this, TaskStatusEnum.Success, 100, "Saved to [" + strSavePath + "]");
            }
            catch (Exception ex)
            {
                Progress(100, ex.Message, TaskStatusEnum.Failed_Error);
                return new Result(this, ex, 100);
            }
        }
    }
}
