/*
 * Lets the user choose either one of the agent's named data connections plus a database on it, or
 * a custom SQL Server connection made in the shared connection builder. Init must run first: it
 * fills the server list from the context and appends the custom item. Populate then restores a
 * saved choice, and GetValue reads the choice back as a connection name, a database name and a
 * custom connection. Choosing a named server lists that server's databases in the second box.
 * Choosing the custom item opens the builder and disables the database box.
 */
using System;
using System.Data.SqlClient;
using System.Windows.Forms;
using BrareNex.Common;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using BrareNex.SharedControls;

namespace BrareNex.ServerAgent.Controls
{
    /// <summary>
    /// Picks a SQL database: a named server of the agent with one of its databases, or a custom
    /// connection built with the shared connection builder.
    /// </summary>
    public class SqlDatabaseSelector : UserControl
    {
        /// <summary>
        /// This sentinel text is compared with the selected server item to tell the custom choice
        /// from a named server.
        /// </summary>
        private const string CustomItem = "(Custom Connection...)";
        private readonly ComboBox cboServer = new ComboBox() { DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Top };
        /// <summary>
        /// This box keeps the editable default style, so a database that is not in the list can be
        /// typed; GetValue reads its trimmed Text.
        /// </summary>
        private readonly ComboBox cboDatabase = new ComboBox() { Dock = DockStyle.Top };
        private AgentContext Context = null;
        private dbConnectionBase Custom = null;

        public SqlDatabaseSelector()
        {
            // Docking follows reverse z-order, so adding the database box first leaves the server
            // box at the top, above it.
            Controls.Add(cboDatabase);
            Controls.Add(cboServer);
            cboServer.SelectionChangeCommitted += cboServer_SelectionChangeCommitted;
        }

        public void Init(AgentContext Context)
        {
            this.Context = Context;
            // Clearing first lets Init run again without duplicate entries.
            cboServer.Items.Clear();
            cboServer.Items.AddRange(Context.DataConnections.Names().ToArray());
            cboServer.Items.Add(CustomItem);
        }

        public void Populate(string ConnectionName, string DatabaseName, dbConnectionBase Connection)
        {
            // An empty connection name means the saved value is custom: ("", "", cn) keeps cn,
            // while ("Main", "Sales", cn) drops it.
            Custom = ConnectionName.IsEmpty() ? Connection : null;
            // A null or empty custom connection leaves nothing selected. A selection made in code
            // does not raise SelectionChangeCommitted, so the builder stays closed here.
            cboServer.SelectedItem = ConnectionName.IsEmpty() ? (Custom == null || Custom.IsEmpty ? null : CustomItem) : ConnectionName;
            cboDatabase.Enabled = Custom == null;
            ListDatabases();
            // Text is set after ListDatabases, which clears the items, so the saved name is shown.
            cboDatabase.Text = Custom == null ? DatabaseName : "";
        }

        /// <summary>
        /// For a custom choice this gives ("", "", Custom). Server "Main" with " Sales " typed
        /// gives ("Main", "Sales", null), and no selection gives ("", the trimmed text, null).
        /// </summary>
        public Object<string, string, dbConnectionBase> GetValue()
        {
            bool IsCustom = (cboServer.SelectedItem as string) == CustomItem;
            return new Object<string, string, dbConnectionBase>()
            {
                Value1 = IsCustom ? "" : (cboServer.SelectedItem as string) ?? "",
                Value2 = IsCustom ? "" : cboDatabase.Text.Trim(),
                Value3 = IsCustom ? Custom : null
            };
        }

        private void cboServer_SelectionChangeCommitted(object sender, EventArgs e)
        {
            if ((cboServer.SelectedItem as string) == CustomItem)
            {
                // The builder edits the previous custom connection, or a new SQL Server one. A
                // null result keeps the previous Custom.
                var cn = dbConnectionBuilder.Show_Build(Custom ?? new dbConnectionBase(DataSourceTypeEnum.SqlServer), false, true, FindForm());
                if (cn != null) Custom = cn;
            }
            cboDatabase.Enabled = (cboServer.SelectedItem as string) != CustomItem;
            ListDatabases();
        }

        /// <summary>Lists the databases of the picked named server (none for a custom connection).</summary>
        private void ListDatabases()
        {
            cboDatabase.Items.Clear();
            // The list stays empty before Init, with no server selected, or for the custom item.
            if (Context == null || !(cboServer.SelectedItem is string Name) || Name == CustomItem) return;
            try
            {
                // Any failure in the lookup, the connection or the query shows an error box. Names
                // read before the failure stay in the list.
                using (var cn = new SqlConnection(Context.DataConnections.Get(Name).ConnectionString))
                using (var cmd = new SqlCommand("SELECT name FROM sys.databases ORDER BY name", cn))
                {
                    cn.Open();
                    using (var rdr = cmd.ExecuteReader())
                        while (rdr.Read()) cboDatabase.Items.Add(rdr.GetString(0));
                }
            }
            catch (Exception ex)
            {
                ErrorBox.Show(ex, "Error Listing Databases", FindForm());
            }
        }
    }
}
