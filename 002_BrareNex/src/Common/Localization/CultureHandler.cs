/*
 * Stores and applies UI text translations for Windows Forms. A CultureHandler keeps containers
 * keyed by a name, which for forms is the runtime type's full name. Each container holds controls,
 * and each control holds one ControlValue per string property; two flat lists of free-text terms
 * and field captions sit alongside. Data arrives through Populate from tables shaped by
 * GetLanguageSQL, or through ImportFrom from a DataSet shaped like ToDataSet's output. Translate
 * calls find components by their Name property through reflection and write stored text back into
 * their properties, while CollectionMode lets misses record the current text for later export.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BrareNex.Common.Extensions;
using BrareNex.Common.Data;
using BrareNex.Common.Collections;
using BrareNex.Common.Helpers;

namespace BrareNex.Common.Localization
{
    [Serializable()]
    public class CultureHandler
    {
        /// <summary>
        /// Containers keyed by their Name; Get(Control) and Translate(Frm) use the form type's
        /// FullName as that name.
        /// </summary>
        private KeyedCollection<string, Container> _Objects = new KeyedCollection<string, Container>(new InsensitiveEqualityComparer());
        /// <summary>
        /// Free-text terms keyed by the English text passed to Translate(string); each entry's
        /// Default is that English text and its Value the translation.
        /// </summary>
        private KeyedCollection<string, ControlValue> _Terms = new KeyedCollection<string, ControlValue>(new InsensitiveEqualityComparer());
        /// <summary>
        /// Captions for Field objects, keyed by the Field's Text as it reads before translation.
        /// </summary>
        private KeyedCollection<string, ControlValue> _FieldTexts = new KeyedCollection<string, ControlValue>(new InsensitiveEqualityComparer());

        public KeyedCollection<string, Container> Objects => _Objects;

        public KeyedCollection<string, ControlValue> Terms => _Terms;

        public KeyedCollection<string, ControlValue> FieldTexts => _FieldTexts;

        /// <summary>
        /// Populate uses Lang as a column name in the term, field and control tables, so it must
        /// match a column there.
        /// </summary>
        public string Lang { get; set; } = "EN";

        public string Language { get; set; } = "English";

        /// <summary>
        /// When true, Translate and AddOrTranslate register unknown containers, controls, terms and
        /// field texts so their current text is collected; when false, unknown ones are not added.
        /// </summary>
        public bool CollectionMode { get; set; } = false;

        /// <summary>
        /// Each Populate overload raises this after the new data is in place; Populate(DataSet)
        /// raises it twice, once from the overload it calls and once itself.
        /// </summary>
        public event EventHandler LanguageChanged;

        [Serializable()]
        public class Container : Libraries.IIndexableObject<string>
        {
            /// <summary>
            /// Supplies CollectionMode and is handed to ITranslatable components, so it must be set
            /// before any AddOrTranslate or Translate call.
            /// </summary>
            protected internal CultureHandler Parent { get; set; } = null;

            public string Name { get; set; } = "";

            public KeyedCollection<string, Control> Controls { get; } = new KeyedCollection<string, Control>(new InsensitiveEqualityComparer());

            public string KeyForItem => Name;

            public override string ToString()
            {
                return Name;
            }

            public Container(CultureHandler parent, string name)
            {
                Parent = parent;
                Name = name;
            }

            /// <summary>
            /// Finds or creates the Control entry, then its ControlValue for Property. A non-empty
            /// Original replaces the stored Default and a non-empty Value replaces the translation,
            /// so empty inputs keep what is stored. Returns the Control, not the value.
            /// </summary>
            public Control Add(string ControlName, string Property, string Original, string Value = "")
            {
                var ctl = new Control(ControlName);
                if (Controls.Contains(ctl.KeyForItem))
                {
                    ctl = Controls[ctl.KeyForItem];
                }
                else
                {
                    Controls.Add(ctl);
                }

                var vTmp = ctl.Get(Property, Original);
                if (Value.IsNotEmpty())
                {
                    vTmp.Value = Value;
                }
                return ctl;
            }

            public Control Add(System.Windows.Forms.Control Ctl)
            {
                // Registers the control's current Text as both original and translation.
                return Add(Ctl.Name, "Text", Ctl.Text, Ctl.Text);
            }

            public void AddOrTranslate(Component Ctl, params string[] Properties)
            {
                // Name is read by reflection, so the component type must expose a Name property.
                var Name = Ctl.GetType().GetProperty("Name").GetValue(Ctl).ToString();
                if (Name.IsEmpty())
                    return;

                // Outside CollectionMode an unknown control gets a detached Control that is never
                // stored; its Values are empty, so the loop below finds no translations and adds
                // nothing.
                Control Container = new Control(Name);
                if (Controls.Contains(Container.KeyForItem))
                {
                    Container = Controls[Container.KeyForItem];
                }
                else if (Parent.CollectionMode)
                {
                    Controls.Add(Container);
                }
                for (int cnt = 0, loopTo = Properties.Length - 1; cnt <= loopTo; cnt++)
                {
                    // Only string-typed properties are considered; GetProperty matches names
                    // case-sensitively, so a listed name the type spells differently yields null
                    // and is skipped.
                    var vProperty = Ctl.GetType().GetProperty(Properties[cnt], typeof(string));
                    var vPropertyValue = vProperty?.GetValue(Ctl);
                    if (vPropertyValue is null)
                        continue;

                    // Text of these textbox types is skipped, so it is neither overwritten nor
                    // collected.
                    if (Ctl.GetType().Name.IsIn("Textbox", "PRTextbox") && vProperty.Name == "Text")
                        continue;
                    
                    // Looks up with null as the fallback for a property that has no stored value.
                    var xctl = Container.Values[vProperty.Name, null];
                    if (xctl != null)
                    {
                        vProperty.SetValue(Ctl, xctl.ToString());
                    }
                    else if (Parent.CollectionMode)
                    {
                        // Empty texts are not recorded, so blank properties produce no entries.
                        if (vPropertyValue.ToString().IsNotEmpty())
                        {
                            xctl = new ControlValue(vProperty.Name, vPropertyValue.ToString());
                            Container.Values.Add(xctl);
                        }
                    }
                }

            }

            /// <summary>
            /// Applies the same property list to each component in turn.
            /// </summary>
            public void AddOrTranslate(string[] Properties, params Component[] Controls)
            {
                for (int cnt = 0, loopTo = Controls.Length - 1; cnt <= loopTo; cnt++)
                    AddOrTranslate(Controls[cnt], Properties);
            }

            public void AddOrTranslate(params Component[] Controls)
            {
                for (int cnt = 0, loopTo = Controls.Length - 1; cnt <= loopTo; cnt++)
                    AddOrTranslate(Controls[cnt], new[] { "Text", "Tooltip", "WatermarkText" });
            }

            /// <summary>
            /// Get all components declared as fields, regardless of modifiers: public, private, etc.
            /// </summary>
            /// <param name="Frm"></param>
            /// <returns></returns>
            internal List<Component> GetComponents(System.Windows.Forms.Control Frm)
            {
                // GetFields with Instance and both visibility flags returns the runtime type's
                // fields and inherited non-private ones; private fields of base classes are not
                // returned. Null fields and components without a Name property are dropped.
                List<Component> list = Frm.GetType().GetFields(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance)
                    .Where(field => typeof(Component).IsAssignableFrom(field.FieldType)) //get Components
                    .Select(field => new { field, component = (Component)field.GetValue(Frm) })
                    .Where(f => f.component != null && f.component.GetType().GetProperty("Name") != null) //Name prop is required
                    .Select(f => f.component)
                    .ToList();
                return list;
            }

            public void Translate(System.Windows.Forms.Control Frm)
            {
                var comps = GetComponents(Frm);
                for (int cnt = 0, loopTo = comps.Count - 1; cnt <= loopTo; cnt++)
                {
                    var comp = comps[cnt];
                    var Name = comp.GetType().GetProperty("Name").GetValue(comp).ToString();
                    // Components implementing ITranslatable translate themselves with the whole
                    // handler and bypass this container's stored values.
                    if (typeof(ITranslatable).IsAssignableFrom(comp.GetType()))
                    {
                        ((ITranslatable)comp).Translate(Parent);
                        continue;
                    }
                    Translate(comp);
                }
                // The form is handed to ITranslatable only after its components; its own Text is
                // not looked up in this container here.
                if (typeof(ITranslatable).IsAssignableFrom(Frm.GetType()))
                {
                    ((ITranslatable)Frm).Translate(Parent);
                }
            }


            /// <summary>
            /// Registers an unknown named component only in CollectionMode, then lets its Control
            /// entry apply or collect the values.
            /// </summary>
            public void Translate(Component Ctl)
            {
                var Name = Ctl.GetType().GetProperty("Name").GetValue(Ctl).ToString();
                if (!Name.IsEmpty())
                {
                    if (!Controls.Contains(Name) && Parent.CollectionMode)
                    {
                        Controls.Add(new Control(Name));
                        Controls[Name].Translate(Ctl);
                    }
                    else if (Controls.Contains(Name))
                    {
                        Controls[Name].Translate(Ctl);
                    }
                }
            }
        }

        [Serializable()]
        public class Control : Libraries.IIndexableObject<string>
        {
            public string Name { get; set; } = "";

            /// <summary>
            /// Stored per property name; unlike the handler's collections, this one is built
            /// without an InsensitiveEqualityComparer.
            /// </summary>
            public KeyedCollection<string, ControlValue> Values { get; } = new KeyedCollection<string, ControlValue>();

            public string KeyForItem => Name;

            public Control()
            {
            }

            public Control(string name)
            {
                Name = name;
            }

            public override string ToString()
            {
                return Name;
            }

            /// <summary>
            /// Returns the stored value for PropertyName and refreshes its Default when a non-empty
            /// one is given. Otherwise it creates and stores a new value whose Default is the given
            /// text and whose translation is empty.
            /// </summary>
            public ControlValue Get(string PropertyName, string Default = "")
            {
                ControlValue x;
                if (Values.Contains(PropertyName))
                {
                    x = Values[PropertyName];
                    if (Default.IsNotEmpty())
                        x.Default = Default;
                }
                else
                {
                    x = new ControlValue(PropertyName, Default);
                    Values.Add(x);
                }
                return x;
            }

            private List<string> DontTranslateControls()
            {
                List<string> vResult = new List<string>();
                // Text of these numeric input types is left alone, as with textboxes.
                vResult.AddRange(new[] { "IntegerInput", "DoubleInput" });
                return vResult;
            }


            public void Translate(Component Ctl)
            {
                Translate(Ctl, "Text", "Tooltip", "WatermarkText");
            }


            /// <summary>
            /// Runs in two passes: the listed string properties are translated or recorded, then
            /// every other stored value for this control is written to the property of the same
            /// name.
            /// </summary>
            public void Translate(Component Ctl, params string[] Properties)
            {
                var Name = Ctl.GetType().GetProperty("Name").GetValue(Ctl).ToString();
                if (Name.IsEmpty())
                    return;

                List<string> vDontTranslate = DontTranslateControls();
                List<string> vPropertyDone = new List<string>();
                for (int cnt = 0, loopTo = Properties.Length - 1; cnt <= loopTo; cnt++)
                {
                    var vProperty = Ctl.GetType().GetProperty(Properties[cnt], typeof(string));
                    var vPropertyValue = vProperty?.GetValue(Ctl);
                    if (vPropertyValue is null)
                        continue;

                    // A type whose name contains textbox in any case, or one listed by
                    // DontTranslateControls, keeps its Text. Marking Text done also stops the
                    // second pass from writing a stored Text.
                    if ((Ctl.GetType().Name.ToLower().Contains("textbox") || vDontTranslate.Contains(Ctl.GetType().Name)) && vProperty.Name == "Text")
                    {
                        vPropertyDone.Add(vProperty.Name);
                        continue;
                    }

                    var vTranslated = Values[vProperty.Name, null];
                    vPropertyDone.Add(vProperty.Name);
                    if (vTranslated != null)
                    {
                        vProperty.SetValue(Ctl, vTranslated.ToString());
                        continue;
                    }

                    // Unlike AddOrTranslate, a miss here records the current non-empty text
                    // regardless of CollectionMode.
                    if (vPropertyValue.ToString().IsNotEmpty())
                    {
                        vTranslated = new CultureHandler.ControlValue(vProperty.Name, vPropertyValue.ToString());
                        Values.Add(vTranslated);
                    }
                }

                // Values.Count is read once, after the first pass; values added there are in
                // vPropertyDone and are skipped. For example, a stored HeaderText value whose name
                // is absent from Properties is applied here.
                for (int cnt = 0, loopTo1 = Values.Count - 1; cnt <= loopTo1; cnt++)
                {
                    var x = Values[cnt];
                    if (vPropertyDone.Contains(x.Name))
                        continue;
                    
                    // This lookup has no type filter, and the property is written with a string.
                    var vProperty = Ctl.GetType().GetProperty(x.Name);
                    var vPropertyValue = vProperty?.GetValue(Ctl);
                    // Get replaces the stored Default with the property's current non-empty text
                    // before applying it. An empty translation therefore writes that current text
                    // back, and ToDataSet later exports it as Original.
                    if (vPropertyValue != null)
                        vProperty.SetValue(Ctl, Get(x.Name, vPropertyValue.ToString()).ToString());
                }
            }
        }

        [Serializable()]
        public class ControlValue : Libraries.IIndexableObject<string>
        {
            public string Name { get; set; } = "";

            public string Value { get; set; } = "";

            public string Default { get; set; } = "";

            public string KeyForItem => Name;

            public override string ToString()
            {
                // Uses the translation and falls back to Default through OnEmpty; e.g. Value ""
                // with Default "Save" yields "Save".
                return Value.OnEmpty(Default);
            }

            public ControlValue(string name)
            {
                Name = name;
            }

            /// <summary>
            /// Default holds the original text and Value the translation.
            /// </summary>
            public ControlValue(string name, string DefaultValue, string value = "")
                : this(name)
            {
                Default = DefaultValue;
                Value = value;
            }
        }

        public CultureHandler.Container Get(string ObjectName)
        {
            // The candidate is built first so the key comes from KeyForItem; an existing container
            // with that name is returned instead.
            var cont = new CultureHandler.Container(this, ObjectName);

            if (Objects.Contains(cont.KeyForItem))
                return Objects[cont.KeyForItem];
            else
            {
                Objects.Add(cont);
                return cont;
            }
        }

        public CultureHandler.Container Get(System.Windows.Forms.Control Ctl)
        {
            // Uses the runtime type's FullName, the same key Translate(Frm) uses.
            return Get(Ctl.GetType().FullName);
        }
        public CultureHandler.Container Get(System.Type Type)
        {
            return Get(Type.FullName);
        }

        public void Populate(CultureHandler Other)
        {
            Lang = Other.Lang;
            Language = Other.Language;
            // Takes over the collections exposed by the other handler instead of adding entries
            // one by one; CollectionMode is not taken over.
            _Objects = Other.Objects;
            _Terms = Other.Terms;
            _FieldTexts = Other.FieldTexts;
            if (LanguageChanged != null)
                LanguageChanged(this, new EventArgs());
        }

        public void Populate(string Lang, string Language, DataTable tblControls, DataTable tblTerms, DataTable tblFields)
        {
            this.Lang = Lang;
            this.Language = Language;

            // Everything is cleared first, so entries collected earlier are lost.
            Terms.Clear();
            FieldTexts.Clear();
            Objects.Clear();
            //Populate terms
            for (int cnt = 0, loopTo = tblTerms.Rows.Count - 1; cnt <= loopTo; cnt++)
                AddTerm(tblTerms.Rows[cnt]["Name"].ToString(), tblTerms.Rows[cnt][Lang].ToString());

            for (int cnt = 0, loopTo1 = tblFields.Rows.Count - 1; cnt <= loopTo1; cnt++)
                AddFieldText(tblFields.Rows[cnt]["Name"].ToString(), tblFields.Rows[cnt][Lang].ToString());

            // Remembers the last container so consecutive rows with the same ContainerName skip
            // the lookup; rows for one container need not be adjacent, since Get returns the
            // existing one.
            CultureHandler.Container cont = null;
            for (int cnt = 0, loopTo = tblControls.Rows.Count - 1; cnt <= loopTo; cnt++)
            {
                var vRow = tblControls.Rows[cnt];
                if (cont is null || cont.Name != vRow["ContainerName"].ToString())
                {
                    cont = Get(vRow["ContainerName"].ToString());
                }
                // The EN column supplies the original and the Lang column the translation; with
                // Lang EN both are the same column.
                cont.Add(vRow["ControlName"].ToString(), vRow["PropertyName"].ToString(), vRow["EN"].ToString(), vRow[Lang].ToString());
            }

            if (LanguageChanged != null)
                LanguageChanged(this, new EventArgs());
        }

        public void Populate(DataSet ds)
        {
            // Tables are read by position in the order of GetLanguageSQL's four statements:
            // language row, controls, terms, fields. The first table must have at least one row.
            var vRow = ds.Tables[0].Rows[0];
            Populate(vRow["Lang"].ToString(), vRow["Language"].ToString(), ds.Tables[1], ds.Tables[2], ds.Tables[3]);
            if (LanguageChanged != null)
                LanguageChanged(this, new EventArgs());
        }

        public static string GetLanguageSQL(string Lang = "EN")
        {
            /*
           This query gets the language from the language tables. 
           The language codes (Lang) can have tripping issues if not handled properly.
           This will get you the appropriate sql for the data tables.
       */

            Lang = new string(Lang.Where(c => char.IsLetterOrDigit(c) || c == '_').ToArray());
            // Lang has been reduced to letters, digits and underscores (de-CH becomes deCH) and is
            // spliced in as a literal and a column name. For DE the select list reads Ctls.EN AS
            // Original, Ctls.DE. The Replace below turns every Original into EN, so Populate finds
            // its EN column; for EN the second column is Ctls.EN itself.
            string Sql = "SELECT * FROM metaLang WHERE (Lang = '" + Lang + "');SELECT Cont.ContainerID, Cont.ContainerName, Ctls.ControlName, Ctls.PropertyName, Ctls.EN AS Original, Ctls." + Lang + " FROM metaLangContainer Cont INNER JOIN metaLangControls Ctls ON Cont.ContainerID = Ctls.ContainerID;SELECT Name, " + Lang + " FROM metaLangTerms WHERE (TypeID = 0);SELECT Name, EN AS Original, " + Lang + " FROM metaLangTerms WHERE (TypeID = 1)";
            // Compared after upper-casing, so en also counts as English.
            if (Lang.ToUpper().Trim() != "EN")
                Sql = Sql.Replace("Original", "EN");
            return Sql;
        }

        public void Translate(System.Windows.Forms.Control Frm)
        {
            // Looks up with null as the fallback; outside CollectionMode an unknown form is
            // skipped by the null-conditional call.
            var Container = Objects[Frm.GetType().FullName, null];
            if (Container is null && CollectionMode)
            {
                Container = new CultureHandler.Container(this, Frm.GetType().FullName);
                Objects.Add(Container);
            }

            Container?.Translate(Frm);
        }

        public void Translate(System.Windows.Forms.Control Frm, string[] Properties, params Component[] Controls)
        {
            // A container is built up front. When the form is unknown and CollectionMode is off,
            // it stays detached and AddOrTranslate then changes nothing.
            var vContainer = new CultureHandler.Container(this, Frm.GetType().FullName);


            if (Objects.Contains(Frm.GetType().FullName))
            {
                vContainer = Objects[Frm.GetType().FullName];
            }
            else if (CollectionMode)
            {
                Objects.Add(vContainer);
            }

            vContainer.AddOrTranslate(Properties, Controls);
        }

        public void Translate(System.Windows.Forms.Control Frm, params Component[] Controls)
        {
            Translate(Frm, new[] { "Text", "Tooltip", "WatermarkText" }, Controls);
        }

        public string Translate(string English)
        {
            // A known term returns its translation or, if that is empty, its English Default.
            if (Terms.Contains(English))
                return Terms[English].ToString();
            if (CollectionMode)
                return AddTerm(English, "", false).ToString();
            return English;
        }

        public void Translate(IEnumerable<BrareNex.Common.Data.Field> Fields)
        {
            // Fields is enumerated by Count() and then by ElementAt for each index, so it must
            // yield the same items on every pass.
            for (int cnt = 0, loopTo = Fields.Count() - 1; cnt <= loopTo; cnt++)
                Translate(Fields.ElementAt(cnt));
        }

        public void Translate(Field Fld)
        {
            // Keyed by the current Text, so after a successful translation a second call looks up
            // the translated text instead.
            if (FieldTexts.Contains(Fld.Text))
            {
                Fld.Text = FieldTexts[Fld.Text].ToString();
            }
            else if (CollectionMode)
            {
                AddFieldText(Fld.Text, "");
            }
        }

        public CultureHandler.ControlValue AddTerm(string English, string Translated, bool PreventDuplicates = true)
        {
            ControlValue Term = null;
            // With PreventDuplicates false, the existing entry is not checked and a new one is
            // added under the same key.
            if (PreventDuplicates && Terms.Contains(English))
            {
                Term = Terms[English];
            }
            else
            {
                Term = new ControlValue(English, English, Translated);
                Terms.Add(Term);
            }

            // Runs for reused terms too, so an empty Translated clears an existing translation.
            Term.Value = Translated;
            return Term;
        }

        public CultureHandler.ControlValue AddFieldText(string English, string Translated, bool PreventDuplicates = true)
        {
            ControlValue Term = null;
            if (PreventDuplicates && FieldTexts.Contains(English))
            {
                Term = FieldTexts[English];
            }
            else
            {
                // Name and Default both hold the English text.
                Term = new ControlValue(English, English, Translated);
                FieldTexts.Add(Term);
            }

            Term.Value = Translated;
            return Term;
        }

        public DataSet ToDataSet()
        {
            // Table and column names match what ImportFrom reads. Populate(DataSet) reads tables
            // by position and expects Lang and Language columns, which this Language table does
            // not have.
            var vResult = new DataSet("Culture");
            DataTable Lang;
            DataTable Ctl;
            DataTable Term;
            DataTable Field;

            Lang = vResult.Tables.Add("Language");
            Lang.Columns.Add("Code", typeof(string));
            Lang.Columns.Add("Name", typeof(string));

            Ctl = vResult.Tables.Add("Controls");
            Ctl.Columns.Add("ContainerName", typeof(string));
            Ctl.Columns.Add("ControlName", typeof(string));
            Ctl.Columns.Add("PropertyName", typeof(string));
            Ctl.Columns.Add("Original", typeof(string));
            Ctl.Columns.Add("Value", typeof(string));

            Term = vResult.Tables.Add("Terms");
            Term.Columns.Add("Name", typeof(string));
            Term.Columns.Add("Value", typeof(string));

            Field = vResult.Tables.Add("Fields");
            Field.Columns.Add("Name", typeof(string));
            Field.Columns.Add("Value", typeof(string));

            Lang.Rows.Add(new object[] {
            this.Lang,
            this.Language
         });

            // Only Name and Value are exported for terms and fields; their Default equals Name
            // when created through AddTerm or AddFieldText.
            for (int cnt = 0, loopTo = Terms.Count - 1; cnt <= loopTo; cnt++)
                Term.Rows.Add(new object[] {
                    Terms[cnt].Name,
                    Terms[cnt].Value
                    });

            for (int cnt = 0, loopTo1 = FieldTexts.Count - 1; cnt <= loopTo1; cnt++)
                Field.Rows.Add(new object[] {
                    FieldTexts[cnt].Name,
                    FieldTexts[cnt].Value
                    });

            // Flattens the tree to one row per container, control and property; Original is the
            // value's Default.
            for (int cnt = 0, loopTo2 = Objects.Count - 1; cnt <= loopTo2; cnt++)
            {
                var vObj = Objects[cnt];
                for (int cnt2 = 0, loopTo3 = vObj.Controls.Count - 1; cnt2 <= loopTo3; cnt2++)
                {
                    var vCtl = vObj.Controls[cnt2];
                    for (int cnt3 = 0, loopTo4 = vCtl.Values.Count - 1; cnt3 <= loopTo4; cnt3++)
                        Ctl.Rows.Add(new object[] {
                         vObj.Name,
                         vCtl.Name,
                         vCtl.Values[cnt3].Name,
                         vCtl.Values[cnt3].Default,
                         vCtl.Values[cnt3].Value
                    });
                }
            }

            return vResult;
        }

        public void ImportFrom(DataSet ds, bool ClearFirst = false)
        {
            // Without ClearFirst, entries are merged; Lang and Language are left unchanged either
            // way.
            if (ClearFirst)
            {
                Objects.Clear();
                Terms.Clear();
                FieldTexts.Clear();
            }

            // Null values become empty strings through OnNull; an empty term value clears an
            // existing translation, because AddTerm always assigns it.
            var Table = ds.Tables["Terms"];
            for (int cnt = 0, loopTo = Table.Rows.Count - 1; cnt <= loopTo; cnt++)
                AddTerm(Table.Rows[cnt]["Name"].ToString(), Table.Rows[cnt]["Value"].OnNull("").ToString());

            Table = ds.Tables["Fields"];
            for (int cnt = 0, loopTo1 = Table.Rows.Count - 1; cnt <= loopTo1; cnt++)
                AddFieldText(Table.Rows[cnt]["Name"].ToString(), Table.Rows[cnt]["Value"].OnNull("").ToString());

            Table = ds.Tables["Controls"];
            for (int cnt = 0, loopTo2 = Table.Rows.Count - 1; cnt <= loopTo2; cnt++)
            {
                var Container = Table.Rows[cnt]["ContainerName"].ToString();
                var Ctl = Table.Rows[cnt]["ControlName"].ToString();
                var prop = Table.Rows[cnt]["PropertyName"].ToString();
                var en = Table.Rows[cnt]["Original"].ToString();
                // Control values are trimmed, and Container.Add ignores an empty value, so a blank
                // cell keeps any translation already stored for that property.
                var value = Table.Rows[cnt]["Value"].OnNull("").ToString().Trim();
                Get(Container).Add(Ctl, prop, en, value);
            }
        }
    }
}
