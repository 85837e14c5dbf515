/*
 * Bundles everything a manager form needs: its columns, filters, primary key, a report list and
 * two data sets. It is marked as transportable and serializable. Translate passes only the columns
 * and filters to the culture handler.
 */
using BrareNex.Common.Data;
using BrareNex.Common.Localization;
using BrareNex.Libraries;
using BrareNex.Libraries.TransportObjects;
using System;
using System.Data;

namespace BrareNex.Common.ManagerForms
{
  [Serializable]
  public class ManagerFormData: ITransportableObject, ITranslatable
  {
    /// <summary>
    /// Stays -1 unless the int constructor sets it.
    /// </summary>
    public int ManagerFormID { get; set; } = -1;
    public FieldCollection<Column> Columns { get; set; } = new FieldCollection<Column>();
    public FieldCollection<FilterField> Filters { get; set; } = new FieldCollection<FilterField>();
    public DataFieldBase PrimaryKey { get; set; } = null;
    public DataTable ReportList { get; set; } = null;
    public DataSet OtherData { get; set; } = null;
    public DataSet LookupData { get; set; } = null;

    public ManagerFormData()
    {
    }

    public ManagerFormData(int TableNo)
    {
      ManagerFormID = TableNo;
    }

    public void Translate(CultureHandler Handler)
    {
      Handler.Translate(Columns);
      Handler.Translate(Filters);
    }
  }
}
