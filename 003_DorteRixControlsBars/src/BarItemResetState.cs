/*
 * Holds one bar item's name, index, visibility and type name as a plain mutable record with one
 * property per field; [Serializable] lets runtime serialization carry all four private fields.
 */
using System;

namespace DorteRix.Controls.Bars
{
    [Serializable]
    public class BarItemResetState
    {
        private string pName;

        private int pIndex;

        private bool pVisible;

        private string pTypeName;

        public int Index
        {
            get { return this.pIndex; }
            set { this.pIndex = value; }
        }

        public string Name
        {
            get { return this.pName; }
            set { this.pName = value; }
        }

        public string TypeName
        {
            get { return this.pTypeName; }
            set { this.pTypeName = value; }
        }

        public bool Visible
        {
            get { return this.pVisible; }
            set { this.pVisible = value; }
        }

        public BarItemResetState()
        {
        }

        /// <summary>
        /// Passes an empty string rather than null as the type name, whereas the parameterless
        /// constructor leaves Name and TypeName null, Index 0 and Visible false.
        /// </summary>
        public BarItemResetState(string name, int index, bool visible) : this(name, index, visible, "")
        {
        }

        public BarItemResetState(string name, int index, bool visible, string typeName)
        {
            this.pName = name;
            this.pIndex = index;
            this.pVisible = visible;
            this.pTypeName = typeName;
        }
    }
}
