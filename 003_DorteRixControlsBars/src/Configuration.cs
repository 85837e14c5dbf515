/*
 * Saves and restores the order and visibility of a bar's items as an XML file, keyed to the
 * version of the assembly that defines the parent form. SaveConfiguration takes a snapshot of each
 * item's name, index, visibility and type name, lets the bar add its own data, and serializes the
 * result. LoadConfiguration deserializes the file, hands it to the bar, then reapplies the stored
 * index and visibility to the items with matching names. A saved file is applied only when its
 * version equals the current assembly version. Both directions must build the serializer with the
 * same extra types.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;

namespace DorteRix.Controls.Bars
{
    internal class Configuration<TBarItem> where TBarItem : BarItem
    {
        // Methods
        #region Constructor
        public Configuration()
        {
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Searches the stored states by name in order and returns the first match, or null when no
        /// state has that name or the list is empty.
        /// </summary>
        private static BarItemResetState Find(ArrayList itemsState, string name)
        {
            foreach (BarItemResetState state in itemsState)
            {
                if (state.Name == name)
                    return (state);
            }
            return (null);
        }
        /// <summary>
        /// Builds one reset state per item in collection order, so the stored list mirrors the
        /// current layout; an empty collection yields an empty list.
        /// </summary>
        private static ArrayList GetBarItemResetStateList(BarItemCollection<TBarItem> barItems)
        {
            ArrayList resetTypes;

            resetTypes = new ArrayList();
            foreach (TBarItem item in barItems)
            {
                BarItemResetState resetItem;
                resetItem = new BarItemResetState(item.Name, item.Index, item.Visible, item.GetType().Name);
                resetTypes.Add(resetItem);
            }
            return (resetTypes);
        }
        private static string GetParentFormVersion(Form parentForm)
        {
            Assembly assembly;
            string version;

            assembly = parentForm.GetType().Assembly;
            version = assembly.GetName().Version.ToString();
            
            return(version);
        }
        private static void SetItemStateFromConfigurationInformation(Form parentForm, Bar bar, BarItemCollection<TBarItem> barItems, ConfigurationInformation configurationInformation)
        {
            try
            {
                string applicationVersion;
                
                applicationVersion = GetParentFormVersion(parentForm);
                
                // A null load result or a version mismatch skips every change and leaves the items
                // as they are; the finally block still re-enables layout and runs it.
                if ((configurationInformation != null) && (configurationInformation.Version == applicationVersion))
                {
                    ArrayList deleteItems;

                    // Layout is suspended while many items change index and visibility, so the bar
                    // lays out once in the finally block instead of after each change.
                    bar.DisableLayout = true;
                    foreach (BarItemResetState state in configurationInformation.BarItemsResetValue)
                    {
                        BarItem item;
                        
                        item = (BarItem)barItems.Find(state.Name);
                        
                        // Stored names with no matching current item are ignored.
                        if (item != null)
                        {
                            item.Index = state.Index;
                            item.Visible = state.Visible;
                        }
                    }

                    // Items whose names are absent from the stored list are removed. They are
                    // collected first and removed in a separate loop, so the collection is not
                    // changed while it is being enumerated.
                    deleteItems = new ArrayList();
                    foreach (BarItem item in barItems)
                    {
                        if (Find(configurationInformation.BarItemsResetValue, item.Name) == null)
                        {
                            deleteItems.Add(item);
                        }
                    }

                    foreach (BarItem item in deleteItems)
                    {
                        barItems.Remove((TBarItem)(object)item);
                    }
                }
            }
            finally
            {
                bar.DisableLayout = false;
                bar.PerformLayout();
            }
        }
        #endregion
        
        #region Internal Methods
        /// <summary>
        /// For form "MainForm" and component "sideBar1", this gives
        /// ApplicationData\DorteRix\Controls\Bars\MainForm.sideBar1.xml. Bars with the same form and
        /// component name share one file.
        /// </summary>
        public static string GetDefaultConfigurationFilename(string parentFormName, string componentName)
        {
            string filename;

            filename = parentFormName + "." + componentName + ".xml";

            return (Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + @"\DorteRix\Controls\Bars\" + filename);
        }

        public static void LoadConfiguration(Bar bar, Form parentForm, string filename, BarItemCollection<TBarItem> barItems)
        {
            List<Type> resetTypes;

            // ArrayList and BarItemResetState are added to the bar's own extra types so
            // XmlSerializer can read the untyped ArrayList of reset states; SaveConfiguration
            // builds the same list, and the two must stay in step.
            resetTypes = bar.GetResetTypes();
            resetTypes.Add(typeof(ArrayList));
            resetTypes.Add(typeof(BarItemResetState));

            XmlSerializer serializer = new XmlSerializer(typeof(ConfigurationInformation), resetTypes.ToArray());
            StreamReader reader;
            ConfigurationInformation loadInformation = null;
            
            // File.OpenText throws when the file does not exist, and that exception reaches the
            // caller. The bar receives the loaded data through OnLoadConfiguration before the
            // reader closes and before item state is applied.
            reader = File.OpenText(filename);
            try
            {
                loadInformation = (ConfigurationInformation)serializer.Deserialize(reader);
                bar.OnLoadConfiguration(loadInformation);
            }
            finally
            {
                reader.Close();
            }
            SetItemStateFromConfigurationInformation(parentForm, bar, barItems, loadInformation);
        }

        public static void SaveConfiguration(Form parentForm, string filename, Bar bar, BarItemCollection<TBarItem> barItems)
        {
            List<Type> resetTypes;

            ConfigurationInformation saveInformation;

            saveInformation = new ConfigurationInformation();
            // The snapshot records the current form assembly version and item states; the bar can
            // add to it in OnSaveConfiguration before serialization.
            saveInformation.Version = GetParentFormVersion(parentForm);
            saveInformation.BarItemsResetValue = GetBarItemResetStateList(barItems);

            bar.OnSaveConfiguration(saveInformation);

            resetTypes = bar.GetResetTypes();
            resetTypes.Add(typeof(ArrayList));
            resetTypes.Add(typeof(BarItemResetState));

            XmlSerializer serializer = new XmlSerializer(typeof(ConfigurationInformation), resetTypes.ToArray());
            StreamWriter writer;
            string directory;

            // The folder, for example the one built by GetDefaultConfigurationFilename, is created
            // when missing; File.CreateText then replaces any existing file.
            directory = Path.GetDirectoryName(filename);
            
            if (!Directory.Exists(directory))
            {
                Directory.CreateDirectory(directory);
            }
            
            writer = File.CreateText(filename);
            try
            {
                serializer.Serialize(writer, saveInformation);
            }
            finally
            {
                writer.Close();
            }
        }
        #endregion
    }
}
