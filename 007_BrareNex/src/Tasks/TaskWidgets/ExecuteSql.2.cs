/*
 * Adapts the SQL action widget to the task system and lets it refer to a connection by name
 * instead of storing it inline. Execute(args) resolves a named connection from the context's
 * DataConnections just before running, and Progress forwards updates to the task list. FromDataRow
 * and ToDataRow store the connection in Param1 either as a "Name:"-prefixed name or as a
 * transformed connection string. They keep the database name in Param2 and the remaining settings
 * in Param3 to Param6.
 */
using BrareNex;
using BrareNex.ActionWidgets;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using System;
using System.Data;

namespace BrareNex.Tasks.TaskWidgets
{
    [Serializable]
    /// <summary>
    /// Task Widget that is capable of executing an sql query against a database.
    /// </summary>
    public class ExecuteSql : BrareNex.ActionWidgets.ExecuteSql, IActionTask
    {
        [NonSerialized]
        private TaskArgs CurrentArgs = null;
        /// <summary>
        /// ConnectionName and DatabaseName are used together; the named path applies only when both
        /// are non-empty.
        /// </summary>
        public string ConnectionName { get; set; } = "";
        public string DatabaseName { get; set; } = "";

        /// <summary>
        /// Method used to execute the Widget with the given TaskArgs, which
		/// include anything that the widget needs to execute.
		/// </summary>
        /// <param name="args">The args provided by the IActionTask</param>
        /// <returns>A result that indicates whether the execution was successful or not.</returns>
        public Result Execute(TaskArgs args)
        {
            try
            {
                this.CurrentArgs = args;

                if (!ConnectionName.IsEmpty() && !DatabaseName.IsEmpty())
                    Connection = args.Context.DataConnections.Get(ConnectionName, DatabaseName);

                return Execute();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                this.CurrentArgs = null;
            }
        }

        protected override bool Progress(int Percent, string Message, TaskStatusEnum Status = TaskStatusEnum.Executing)
        {
            var output = base.Progress(Percent, Message, Status);
            CurrentArgs.TaskList.TaskExecuting(this, new Result(this, Status, Percent, Message));

            return output;
        }

        #region Data Importing and Exporting
        public void FromDataRow(AgentContext Context, DataRow Row)
        {
            // Param1 has two forms: a "Name:" prefix marks a named connection, and anything else
            // is an inline connection string run through FromTripleDes with the context key.
            if (!Row["Param1"].ToString().StartsWith("Name:"))
            {
                Connection = dbConnectionBase.NewFromOneString(Row["Param1"].ToString().FromTripleDes(Context.GetKey(), ""), "\r\n");
            } else
            {
                // Named connections load with an empty placeholder connection, which Execute
                // replaces once both names are known.
                Connection = new dbConnectionBase();
                // Replace strips every "Name:" occurrence, not just the prefix.
                ConnectionName = Row["Param1"].ToString().Replace("Name:", "");
            }
            
            DatabaseName = Row["Param2"].OnNull("").ToString();
            SqlStatement = Row["Param3"].OnNull("").ToString();
            SqlFile = Row["Param4"].OnNull("").ToString();
            SplitOn = (SplitOnEnum)Row["Param5"].ToInt();
            UseTransaction = Row["Param6"].ToBool();
        }

        public void ToDataRow(AgentContext Context, DataRow Row)
        {
            // A connection name without a database name is saved in the inline form.
            if (!ConnectionName.IsEmpty() && !DatabaseName.IsEmpty())
            { 
                Row["Param1"] = "Name:" + ConnectionName;
                Row["Param2"] = DatabaseName;
            } else
            {
                Row["Param1"] = Connection.ToOneString("\r\n").ToTripleDes(Context.GetKey());
                // The inline form clears the database name so a reload does not take the named
                // path.
                Row["Param2"] = ""; // Database Name
            }
            
            Row["Param3"] = SqlStatement;
            Row["Param4"] = SqlFile;
            Row["Param5"] = (int)SplitOn;
            Row["Param6"] = UseTransaction.ToValue(1, 0);
        }
        #endregion
    }
}
