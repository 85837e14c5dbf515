/*
 * Deletes every file matched by a list of patterns, reporting progress per file and turning any
 * exception into a failed Result.
 */
using BrareNex;
using System;
using System.Collections.Generic;
using System.IO;

namespace BrareNex.ActionWidgets
{
    [Serializable]
    public class DeleteFiles : ActionWidget
    {
        public List<string> Files { get; set; } = new List<string>();

        protected override bool ProgressHandled
        {
            get
            {
                return true;
            }
        }

        public override bool IsValid()
        {
            // Only checks that a pattern exists, not that it matches anything.
            return Files.Count > 0;
        }

        protected override Result ExecuteTask()
        {
            try
            {
                Progress(0, "Deleting Files", TaskStatusEnum.Starting);
                List<string> FilesToDelete = ProcessWildcards(Files, false);
                for (int i = 0; i < FilesToDelete.Count; i++)
                {
                    // Progress is reported before the existence check; with 3 files it runs
                    // 100/5=20, 40, 60, leaving room below the final 100.
                    Progress(((i + 1) * 100 / (FilesToDelete.Count + 2)), "Deleting File [" + FilesToDelete[i] + "]", TaskStatusEnum.Executing);
                    // A file matched by the pattern but already gone is skipped rather than
                    // treated as an error.
                    if (!File.Exists(FilesToDelete[i]))
                        continue;


                    // The first delete that throws jumps to the catch, so later files in the list
                    // are left in place.
                    File.Delete(FilesToDelete[i]);
                }

                Progress(100, "Files Deleted", TaskStatusEnum.Success);
                return new Result(this, TaskStatusEnum.Success, 100, "Files Deleted");
            }
            catch (Exception ex)
            {
                Progress(100, ex.Message, TaskStatusEnum.Failed_Error);
                return new Result(this, ex, 100);
            }
        }
    }
}
