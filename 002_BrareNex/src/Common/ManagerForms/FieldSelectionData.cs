/*
 * Carries a user's chosen field names for one table and editor. The derived data object adds the
 * full field list and the required names that the choice is made from. Table and user default to
 * -1 and the editor defaults to Generic. Translation touches only the full field list; the
 * selected and required name lists stay as they are.
 */
using BrareNex.Common.Data;
using BrareNex.Common.Extensions;
using BrareNex.Common.Localization;
using System;
using System.Collections.Generic;

namespace BrareNex.Common.ManagerForms
{
    [Serializable]
    public class FieldSelectionUpdateRequest
    {
        public int TableNo { get; set; } = -1;
        public int UserID { get; set; } = -1;
        public FieldUseEnum Editor { get; set; } = FieldUseEnum.Generic;
        public List<string> Selected { get; set; } = new List<string>();

        public FieldSelectionUpdateRequest(int tableNo = -1, FieldUseEnum For = FieldUseEnum.Generic, int userID = -1) {
            TableNo = tableNo;
            Editor = For;
            UserID = userID;
        }
    }
    [Serializable]
    public class FieldSelectionData : FieldSelectionUpdateRequest, ITranslatable
    {
        public FieldCollection<Field> AllFields { get; set; } = new FieldCollection<Field>();
        public List<string> Required { get; set; } = new List<string>();

        /// <summary>
        /// Runs the parameterless base constructor first, so its defaults apply and are then
        /// overwritten with these arguments.
        /// </summary>
        public FieldSelectionData(int mTableNo = -1, FieldUseEnum For = FieldUseEnum.Generic, int UserID = -1) : base()
        {
            TableNo = mTableNo;
            this.UserID = UserID;
            Editor = For;
        }

        public void Translate(CultureHandler Handler)
        {
            Handler.Translate(AllFields);
        }
    }
}
