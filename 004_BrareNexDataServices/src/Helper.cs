/*
 * Holds a list conversion extension that turns strings into object values and can replace blanks
 * with DBNull.
 */
using System;
using System.Collections.Generic;

namespace BrareNex.DataServices
{
    public static class Helper
    {
        internal static List<object> ToObjectList(this List<string> Source, bool ReturnBlanksAsNulls = false)
        {
            var l1 = new List<object>();

            for (var i=0; i <= Source.Count-1; i++)
            {
                var s = Source[i];

                // Only empty strings become DBNull, and only when ReturnBlanksAsNulls is set. Null
                // entries pass the test and stay null, and order and count are kept.
                if (s !="" || !ReturnBlanksAsNulls)
                {
                    l1.Add(s);
                }
                else
                {
                    l1.Add(DBNull.Value);
                }
            }
            return l1;
        }

    }
}
