/*
 * Builds or updates a zip archive from a list of file patterns. ExecuteTask resolves the target
 * path through ProcessTags and decides between a fresh archive and appending to an existing one.
 * It then expands the patterns with ProcessWildcards and adds each file that exists, saving once
 * at the end. Progress is reported through the base Progress method, and any exception becomes a
 * failed Result instead of propagating.
 */
using BrareNex;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using System;
using System.Collections.Generic;

namespace BrareNex.ActionWidgets
{
    /// <summary>
    /// Action Widget that compresses 1 to n files into a zip file.
    /// </summary>
    [Serializable]
    public class CompressToZip : ActionWidget
    {
        protected override bool ProgressHandled => true;

        public List<string> Files { get; set; } = new List<string>();
        public string Password { get; set; } = "";
        public string TargetFilename { get; set; } = "";
        public bool OverwriteZip { get; set; } = true;
        public string Comments { get; set; } = "";
        public CompressToZip() { }

        public override bool IsValid()
        {
            // At least one pattern and a target name are required, but the patterns are not
            // checked here, so a list that matches no files still passes.
            return Files.Count > 0 && !TargetFilename.IsEmpty();
        }

        protected override Result ExecuteTask()
        {
            try
            {
                string SearchPath = ProcessTags(TargetFilename);
                ZipFile Zip = null;

                Progress(1, "Creating / Updating Archive", TaskStatusEnum.Starting);
                // With OverwriteZip set, the old archive is removed first, so the next check falls
                // through to a fresh archive that carries Comments and Password.
                if (OverwriteZip && System.IO.File.Exists(SearchPath))
                    System.IO.File.Delete(SearchPath);

                // Without overwrite, an existing archive is reopened with Password applied, and
                // Comments is used only when a new archive is created.
                if (System.IO.File.Exists(SearchPath))
                    Zip = new ZipFile(SearchPath, true) { Password = this.Password };
                else
                    Zip = new ZipFile(true, Comments, Password);

                Progress(2, "Adding files to archive", TaskStatusEnum.Executing);
                var FilesToAdd = ProcessWildcards(Files, false);
                for (int i = 0; i < FilesToAdd.Count; i++)
                {
                    // Expanded names that no longer exist are skipped silently and get no progress
                    // message.
                    if (!System.IO.File.Exists(FilesToAdd[i]))
                        continue;

                    // The denominator reserves slots for setup and saving; with 3 files the steps
                    // are 3*100/7=42, 57 and 71 before the final 100.
                    Progress((3 + i) * 100 / (4 + FilesToAdd.Count), "Adding File " + FilesToAdd[i], TaskStatusEnum.Executing);
                    Zip.AddFiles(new BrareNex.Libraries.File(FilesToAdd[i], false));
                }

                Zip.SaveTo(SearchPath);

                Progress(100, "Compressed to " + SearchPath, TaskStatusEnum.Success);
                return new Result(this, TaskStatusEnum.Success, 100, "Compressed to " + SearchPath);
            }
            catch (Exception ex)
            {
                Progress(100, ex.Message, TaskStatusEnum.Failed_Error);
                return new Result(this, ex, 100);
            }
            
        }
    }
}
