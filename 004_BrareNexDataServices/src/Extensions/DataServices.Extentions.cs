/*
 * Extension methods that turn DataFieldBase fields into ADO.NET parameters for SqlClient, OleDb
 * and Odbc, translating the field's SqlDbType into the provider's own type enum. The
 * provider-neutral DbParameterCollection overloads pick the provider by the collection's exact
 * runtime type. ParamValue sets or creates a SqlCommand parameter by name. ToInlineSql and
 * ToSqlString render a SqlCommand as SQL text with literal values, either as DECLARE statements
 * before the command or substituted into the command text.
 */
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.Odbc;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Linq;
using System.Text;

namespace BrareNex.DataServices.Extensions
{
  public static class DbObjectsExt
  {
    public static SqlParameter AddField(this SqlParameterCollection Source, DataFieldBase Fld)
    {
      string pn = Fld.FieldName;
      if (!pn.StartsWith("@")) pn = "@" + pn;
      var param = new SqlParameter(pn, Fld.DataType) { Value = Fld.Value };
      Source.Add(param);
      return param;
    }

    public static void AddFieldRange(this SqlParameterCollection Source, IEnumerable<DataFieldBase> Fields)
    {
      for (int i = 0; i <= Fields.Count() - 1; i++)
        Source.AddField(Fields.ElementAt(i));
    }

    /// <summary>
    /// Null-like values, as tested by IsNull, are replaced with DBNull.Value. A missing parameter
    /// is created only when TypeIfNotFound is given; without it, an unknown name returns null and
    /// nothing is set.
    /// </summary>
    public static SqlParameter ParamValue(this SqlCommand cmd, string Name, object Value, System.Data.SqlDbType? TypeIfNotFound = null)
    {
      Name = Name.StartsWithAdd("@");
      if (Value.IsNull()) Value = DBNull.Value;
      if (!cmd.Parameters.Contains(Name) && TypeIfNotFound.HasValue) cmd.Parameters.Add(Name, TypeIfNotFound.Value);
      if (cmd.Parameters.Contains(Name))
      {
        cmd.Parameters[Name].Value = Value;
        return cmd.Parameters[Name];
      }
      else
        return null;
    }

    public static OleDbParameter AddField(this OleDbParameterCollection Source, DataFieldBase Fld)
    {
      string pn = Fld.FieldName;
      if (!pn.StartsWith("@")) pn = "@" + pn;
      // The OleDb type comes from ToOleDbType, so float and money types arrive as
      // OleDbType.Decimal.
      var param = new OleDbParameter(pn, Fld.DataType.ToOleDbType()) { Value = Fld.Value };
      Source.Add(param);
      return param;
    }

    public static void AddFieldRange(this OleDbParameterCollection Source, IEnumerable<DataFieldBase> Fields)
    {
      for (int i = 0; i <= Fields.Count() - 1; i++)
        Source.AddField(Fields.ElementAt(i));
    }

    public static OdbcParameter AddField(this OdbcParameterCollection Source, DataFieldBase Fld)
    {
      string pn = Fld.FieldName;
      if (!pn.StartsWith("@")) pn = "@" + pn;
      // The Odbc type comes from ToOdbcType, with VarChar for names Odbc lacks.
      var param = new OdbcParameter(pn, Fld.DataType.ToOdbcType()) { Value = Fld.Value };
      Source.Add(param);
      return param;
    }

    public static void AddFieldRange(this OdbcParameterCollection Source, IEnumerable<DataFieldBase> Fields)
    {
      for (int i = 0; i <= Fields.Count() - 1; i++)
        Source.AddField(Fields.ElementAt(i));
    }

    public static DbParameter AddField(this DbParameterCollection Source, DataFieldBase Fld)
    {
      // The comparison is on the exact type, so subclasses and any other provider's collection
      // return null, and AddFieldRange then adds nothing for them.
      if (Source.GetType() == typeof(SqlParameterCollection))
        return ((SqlParameterCollection)Source).AddField(Fld);
      else if (Source.GetType() == typeof(OleDbParameterCollection))
        return ((OleDbParameterCollection)Source).AddField(Fld);
      else if (Source.GetType() == typeof(OdbcParameterCollection))
        return ((OdbcParameterCollection)Source).AddField(Fld);
      else
        return null;
    }

    public static void AddFieldRange(this DbParameterCollection Source, IEnumerable<DataFieldBase> Fields)
    {
      for (int i = 0; i <= Fields.Count() - 1; i++)
        Source.AddField(Fields.ElementAt(i));
    }

    /// <summary>
    /// Only names that differ between the enums are mapped explicitly; the default case looks for
    /// an OleDbType member with the same name, e.g. SqlDbType.BigInt gives OleDbType.BigInt, and
    /// falls back to IUnknown when none exists.
    /// </summary>
    public static OleDbType ToOleDbType(this SqlDbType Source)
    {
      switch (Source)
      {
        case SqlDbType.Bit:
          return OleDbType.Boolean;

        case SqlDbType.Date:
          return OleDbType.DBDate;

        case SqlDbType.Image:
          return OleDbType.Binary;

        case SqlDbType.Int:
          return OleDbType.Integer;

        case SqlDbType.NChar:
          return OleDbType.WChar;

        case SqlDbType.NText:
          return OleDbType.LongVarWChar;

        case SqlDbType.NVarChar:
          return OleDbType.VarWChar;

        case SqlDbType.Text:
          return OleDbType.LongVarChar;

        case SqlDbType.Time:
          return OleDbType.DBTime;

        case SqlDbType.UniqueIdentifier:
          return OleDbType.Guid;

        case SqlDbType.DateTime:
        case SqlDbType.SmallDateTime:
        case SqlDbType.Timestamp:
        case SqlDbType.DateTime2:
          return OleDbType.DBTimeStamp;

        case SqlDbType.Float:
        case SqlDbType.Money:
        case SqlDbType.Real:
        case SqlDbType.SmallMoney:
          return OleDbType.Decimal;

        default:
          {
            OleDbType op;
            if (Enum.TryParse<OleDbType>(Source.ToString(), out op))
              return op;
            else
              return OleDbType.IUnknown;
          }
      }
    }

    /// <summary>
    /// DateTime2 and the floating and money types are mapped explicitly; others match by name, e.g.
    /// NVarChar gives OdbcType.NVarChar, with VarChar as the fallback.
    /// </summary>
    public static OdbcType ToOdbcType(this SqlDbType Source)
    {
      switch (Source)
      {
        case SqlDbType.DateTime2:
          return OdbcType.DateTime;
        case SqlDbType.Float:
        case SqlDbType.Money:
        case SqlDbType.Real:
        case SqlDbType.SmallMoney:
          return OdbcType.Double;
        default:
          {
              OdbcType op;
              if (Enum.TryParse<OdbcType>(Source.ToString(), out op))
                  return op;
              else
                  return OdbcType.VarChar;
          }
      }
    }

    public static string ToInlineSql(this SqlCommand cmd, bool DeclareParameters = true, int DefaultCharLength = 8000, string DefaultDecimalPrec = "18, 6")
    {
      StringBuilder sb = new StringBuilder();
      if (!DeclareParameters) sb.Append(cmd.CommandText);
      // Replacing longer names first keeps "@Id" from overwriting the start of "@IdList" during
      // substitution.
      var byNameLength = cmd.Parameters.Cast<SqlParameter>().OrderByDescending(p => p.ParameterName.Length).ToList();
      for (int i = 0; i < cmd.Parameters.Count; i++)
      {
        if (!DeclareParameters)
          sb.Replace(byNameLength[i].ParameterName, byNameLength[i].ToSqlString());
        else
        { 
          sb.Append("DECLARE " + cmd.Parameters[i].ParameterName + " " + cmd.Parameters[i].SqlDbType.ToString());
          // Character and binary types get DefaultCharLength as their length and Decimal gets
          // DefaultDecimalPrec, since DECLARE does not carry the parameters' own sizes.
          if (cmd.Parameters[i].SqlDbType.IsIn(SqlDbType.VarChar, SqlDbType.NVarChar, SqlDbType.VarBinary, SqlDbType.Char, SqlDbType.NChar, SqlDbType.Binary))
            sb.Append($"({DefaultCharLength})");
          else if (cmd.Parameters[i].SqlDbType.IsIn(SqlDbType.Decimal))
            sb.Append("(" + DefaultDecimalPrec + ")");
          sb.AppendLine(" = " + cmd.Parameters[i].ToSqlString());
        }
      }
      if (DeclareParameters) sb.AppendLine(cmd.CommandText);
      return sb.ToString();
    }

    public static string ToSqlString(this SqlParameter param)
    {
      // Null and DBNull become NULL; numbers swap commas for dots, so 3,5 in a comma-decimal
      // culture becomes 3.5; dates are quoted as yyyy-MM-dd HH:mm:ss; everything else is quoted
      // with single quotes doubled, so it's becomes 'it''s'.
      if (param.Value == null || Convert.IsDBNull(param.Value))
        return "NULL";
      else if (param.SqlDbType.IsNumeric())
        return param.Value.ToString().Replace(",", ".");
      else if (param.SqlDbType.IsDateTime())
        return "'" + Convert.ToDateTime(param.Value).ToString("yyyy-MM-dd HH:mm:ss") + "'";
      else
        return "'" + param.Value.ToString().Replace("'", "''") + "'";
    }
  }
}
