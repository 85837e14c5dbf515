/*
 * Holds an email recipient with an optional ID and display name, built from strings, a MailAddress
 * or a data row. IsValid applies a simple character and shape test. ToAddress converts back to a
 * MailAddress, using the display name only when it is set. KeyForItem keys by a positive ID, or
 * else by the lower-cased, trimmed email.
 */
using System.Net.Mail;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using System;
using System.Data;

namespace BrareNex.Common.Web.Emails
{
    [Serializable]
    public class Recipient : IIndexableObject<string>
    {
        public int ID { get; set; } = -1;
        public string Text { get; set; } = "";
        public string Email { get; set; } = "";

        #region Constructors *********************
        public Recipient(string Email) { this.Email = Email; }
        public Recipient(string Email, string DisplayName) : this(Email) { this.Text = DisplayName; }
        public Recipient(MailAddress Src) : this(Src.Address, Src.DisplayName) { }
        public Recipient() { }

        public Recipient(DataRow Row, string fldEmail, string fldText, string fldID)
        {
            Email = Row[fldEmail].ToString();
            // An empty text field name gives no display name. A name containing a bracket is
            // passed to dbx.GetValue as an expression instead of being read as a column.
            if (fldText.IsEmpty()) Text = "";
            else if (fldText.Contains("[")) Text = dbx.GetValue(Row, fldText, true, "|;", "|:");
            else Text = Row[fldText].ToString();
            // With no ID field named, ID stays -1; a null ID value is replaced with -1 before
            // conversion.
            if (!fldID.IsEmpty()) ID = dbx.ToInt(Row[fldID].OnNull(-1), 0);

        }
        #endregion
        #region Methods **************************
        public bool IsValid()
        {
            string[] In = new string[]{" ", "(", ")", "[", "]", "/", "\\", ",", ";", ":", "!", "?", "#", "$", "%", "^", "&", "*", "+", "=", "`", "~",
                                     "\"", "'"};
            if (Email.IsEmpty() || Email.Length <= 5 || Email.ContainsAny(In)) return false;
            else if (Email.Contains(".") && Email.Contains("@") && Email.LastIndexOf(".") > Email.IndexOf("@")) return true;
            else return false;
        }


        public MailAddress ToAddress()
        {
            if (!Text.IsEmpty()) { return new MailAddress(Email, Text); }
            else { return new MailAddress(Email); }
        }
        public override string ToString()
        {
            string s = Text + "  (" + Email + ")";
            if (Text.IsEmpty()) s = Email;
            return s;
        }
        /// <summary>
        /// A positive ID takes priority, so two recipients with the same email but different
        /// positive IDs get separate keys.
        /// </summary>
        public virtual string KeyForItem { get { if (ID > 0) return ID.ToString(); else return Email.ToLower().Trim(); } }
        #endregion
    }
}
