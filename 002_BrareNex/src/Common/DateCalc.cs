/*
 * Holds a signed date offset (a count of days, months, years or hours) that can be chained to
 * further offsets, and applies it to a nullable DateTime. Invoke applies its own offset, then
 * passes the result to NextCalc, so links run in chain order. Constructors take the unit as an
 * enum, a string or two DataRow columns.
 */
using System;

using System.Data;
using BrareNex.Common.Extensions;

namespace BrareNex.Common
{
    [Serializable]
    public class DateCalc
    {
        public int AddNumber { get; set; } = 0;
        public DatePartEnum Part { get; set; } = DatePartEnum.day;
        public DateCalc NextCalc { get; set; } = null;

        public DateCalc() { }
        /// <summary>
        /// Next becomes NextCalc, which Invoke calls after applying this link's offset.
        /// </summary>
        public DateCalc(int Nr, DatePartEnum Part, DateCalc Next = null) { AddNumber = Nr; this.Part = Part; NextCalc = Next; }
        /// <summary>
        /// Starts from the day unit, then the switch overrides it for m, y or h. Any other letter,
        /// including d, keeps day. The assignment below writes to the parameter, not the property.
        /// </summary>
        public DateCalc(int Nr, string Part, DateCalc Next = null) : this(Nr, DatePartEnum.day, Next)
        {
            Part = Part.ToLower().Trim().MaxLength(1);
            switch (Part)
            {
                case "m": this.Part = DatePartEnum.month; break;
                case "y": this.Part = DatePartEnum.year; break;
                case "h": this.Part = DatePartEnum.hour; break;
            }
        }
        public DateCalc(DataRow Row, string fldNr, string fldUnit)
            : this(Row[fldNr].ToInt(0), Row[fldUnit].ToString()) { }

        public override string ToString()
        {
            // Example: AddNumber -3 with day gives "- 3 days", while 1 month gives "+ 1 month".
            if (AddNumber == 0 || Part == DatePartEnum.none) return "= Date";
            else return String.Format("{0} {1} {2}{3}", AddNumber < 0 ? "-" : "+", Math.Abs(AddNumber), Part.ToString(), Math.Abs(AddNumber) > 1 ? "s" : "");
        }

        public DateTime? Invoke(DateTime? dtm)
        {
            // This returns before NextCalc is reached, so the rest of the chain runs only when
            // this link has a non-zero offset and a unit.
            if (dtm == null || AddNumber == 0 || Part == DatePartEnum.none) return dtm;
            else
            {
                DateTime? ret = dtm.Add(AddNumber, Part);
                if (NextCalc != null) return NextCalc.Invoke(ret);
                else return ret;
            }
        }
    }
}
