/*
 * Parses textual comparison operators into OperatorEnum, renders them back as text, and applies
 * them to numbers, dates and strings. Each Compare overload that takes a string operator runs it
 * through FromString and then calls the OperatorEnum overload, so one set of rules decides each
 * value type. Greater_Than and Less_Than are inclusive for numbers and dates. For strings they
 * mean starts-with and ends-with, or strict ordering. Like means equality except for strings,
 * where it runs the pattern matcher in Like. Text that FromString does not recognise becomes None,
 * and every comparison then returns false.
 */
using BrareNex.Common.Extensions;
using System;
using System.Collections.Generic;

namespace BrareNex.Common
{
    public static class Operator
    {
        public static OperatorEnum FromString(string Operator)
        {
            // The text is normalised before matching, so " >= " and "= >" read the same and "LIKE"
            // matches in any case. Strict and inclusive spellings share one value: ">" and ">="
            // both give Greater_Than, and "<" and "<=" both give Less_Than. Any other text,
            // including an empty string, gives None.
            Operator = Operator.Trim().ToLower().Replace(" ", "");
            if (Operator.IsIn("=", "=="))
                return OperatorEnum.Equal;
            else if (Operator.IsIn("!=", "<>"))
                return OperatorEnum.Not_Equal;
            else if (Operator.IsIn(">", ">=", "=>"))
                return OperatorEnum.Greater_Than;
            else if (Operator.IsIn("<", "<=", "=<"))
                return OperatorEnum.Less_Than;
            else if (Operator == "like")
                return OperatorEnum.Like;
            else
                return OperatorEnum.None;
        }

        public static string ToString(OperatorEnum Operator)
        {
            // Greater_Than and Less_Than come back as the inclusive ">=" and "<=", and Not_Equal
            // comes back as "<>". None and any other value give an empty string.
            switch (Operator)
            {
                case OperatorEnum.Equal: return "=";
                case OperatorEnum.Not_Equal: return "<>";
                case OperatorEnum.Greater_Than: return ">=";
                case OperatorEnum.Less_Than: return "<=";
                case OperatorEnum.Like: return "LIKE";
                default: return "";
            }
        }

        public static DateTime? DateFromString(string DateString, string Format = "", DateTime? dtmOnError = null)
        {
            // The optional format and the fallback value go to the ToDateTime string extension.
            // The string overloads of CompareDate pass no fallback, so dtmOnError stays null for
            // them.
            return DateString.ToDateTime(Format, dtmOnError);
        }

        public static bool Like(string MainValue, string pattern)
        {
            // This is a LIKE-style match of MainValue against pattern, made case-insensitive by
            // applying char.ToUpper to both sides. '%' matches any run, '_' matches any one
            // character, "[abc]" matches one listed character and "[^abc]" matches one unlisted
            // character. A bracket may open with one range such as "[a-c]". j walks MainValue and
            // i walks pattern. Example: "abcbd" against "%bd" matches 'b', fails on 'c', rewinds i
            // to the '%' and then matches the final "bd".
            bool match = true;
            // wc is true while a '%' waits for the character that follows it. uscore, b and nb
            // mark a pending '_', bracket set or negated bracket set for the current character.
            bool wc = false;
            bool uscore = false;
            bool b = false;
            bool nb = false;
            bool eos = false;
            // wcpos is the index of the latest '%' in pattern, or -1 before any is seen; at -1 any
            // mismatch ends the match at once.
            int wcpos = -1;
            int i = 0;
            List<char> Brackets = new List<char>();
            char p = '\0';
            for (int j = 0; j < MainValue.Length; j++)
            {
                char s = MainValue[j];
                eos = i >= pattern.Length;
                if (!eos)
                {
                    p = pattern[i];
                    // A run of '%' collapses into one wildcard. p becomes the literal that must
                    // follow it, and the current character is tested against p in the wc branch
                    // below.
                    if (!wc && p == '%')
                    {
                        wcpos = i;
                        wc = true;
                        while (i < pattern.Length && pattern[i] == '%')
                            i++;
                        // After a trailing '%', p is '\0'. No character of MainValue equals it, so
                        // the wildcard absorbs all remaining input.
                        if (i < pattern.Length)
                            p = pattern[i];
                        else
                            p = '\0';
                    }
                    else if (p == '_') { uscore = true; i++; }
                    else if (p == '[')
                    {
                        // A '^' right after '[' makes the set negated.
                        if (pattern[++i] == '^')
                        {
                            nb = true;
                            i++;
                        }
                        else
                            b = true;
                        // The list is cleared for each bracket, so only the current bracket's
                        // characters are tested.
                        Brackets.Clear();
                        // A range is expanded only when it comes first in the bracket and has
                        // exactly the form x-y]. For example, "[a-c]" adds 'A', 'B' and 'C' and
                        // leaves i on the ']'. A reversed range such as "[c-a]" adds nothing.
                        if (pattern[i + 1] == '-' && pattern[i + 3] == ']')
                        {
                            char c = char.ToUpper(pattern[i]);
                            i += 2;
                            char k = char.ToUpper(pattern[i]);
                            if (c <= k)
                                for (char l = c; l <= k; l++)
                                    Brackets.Add(l);
                            i++;
                        }
                        // The other characters up to ']' are taken literally and upper-cased to
                        // match the case-insensitive test. i then moves past the ']'.
                        while (i < pattern.Length && pattern[i] != ']')
                        {
                            Brackets.Add(char.ToUpper(pattern[i]));
                            i++;
                        }
                        i++;
                    }
                }
                if (wc)
                {
                    // While a wildcard is open, characters that differ from p are skipped. The
                    // first equal character closes the wildcard and advances past p.
                    if (char.ToUpper(s) == char.ToUpper(p))
                    {
                        wc = false;
                        i++;
                    }
                }
                else if (uscore)
                {
                    // A '_' consumes this character whatever it is.
                    uscore = false;
                }
                else if (b || nb)
                {
                    bool contains = Brackets.Contains(char.ToUpper(s));
                    // A character outside a positive set, or inside a negated set, rewinds to the
                    // last '%' or fails the whole match.
                    if ((nb && contains) || (b && !contains))
                    {
                        if (wcpos >= 0)
                        {
                            i = wcpos;
                            j--;
                        }
                        else
                        {
                            match = false;
                            break;
                        }
                    }
                    nb = b = false;
                }
                else if (!eos && char.ToUpper(s) == char.ToUpper(p))
                {
                    i++;
                }
                else
                {
                    if (wcpos >= 0)
                    {
                        i = wcpos;
                        // j-- makes the loop examine this same character again, this time against
                        // the pattern from the '%' onwards.
                        j--;
                    }
                    else
                    {
                        match = false;
                        break;
                    }
                }
            }
            // The pattern must also be used up, though trailing '%' characters are allowed. So
            // "ab" matches "ab%%" but not "ab_". An empty MainValue therefore matches only an
            // empty or all-'%' pattern.
            eos = i >= pattern.Length;
            if (match && !eos)
            {
                bool only_wcs_left = true;
                for (int k = i; k < pattern.Length; k++)
                {
                    if (pattern[k] != '%')
                    {
                        only_wcs_left = false;
                        break;
                    }
                }
                if (only_wcs_left)
                    eos = true;
            }
            return match && eos;
        }

        public static List<string> ListAll()
        {
            // The list holds the spellings that ToString produces, for Equal, Not_Equal,
            // Greater_Than, Less_Than and Like. A new list is built on every call, so callers may
            // change it.
            return new List<string>(new string[] { "=", "<>", ">=", "<=", "LIKE" });
        }

        public static bool CompareNumeric(decimal? MainValue, string Operator, decimal? CompareTo)
        {
            return CompareNumeric(MainValue, FromString(Operator), CompareTo);
        }

        public static bool CompareNumeric(decimal? MainValue, OperatorEnum Operator, decimal? CompareTo)
        {
            // A missing value on either side counts as zero, so null equals 0 and null >= -1
            // holds. Like acts as plain equality.
            if (!MainValue.HasValue)
                MainValue = default(decimal);
            if (!CompareTo.HasValue)
                CompareTo = default(decimal);
            if (Operator.IsIn(OperatorEnum.Equal, OperatorEnum.Like))
                return MainValue.Value == CompareTo.Value;
            else if (Operator == OperatorEnum.Not_Equal)
                return MainValue.Value != CompareTo.Value;
            else if (Operator == OperatorEnum.Greater_Than)
                return MainValue.Value >= CompareTo.Value;
            else if (Operator == OperatorEnum.Less_Than)
                return MainValue.Value <= CompareTo.Value;
            else
                return false;
        }

        public static bool CompareNumeric(double MainValue, string Operator, double CompareTo)
        {
            return CompareNumeric(MainValue, FromString(Operator), CompareTo);
        }

        public static bool CompareNumeric(double MainValue, OperatorEnum Operator, double CompareTo)
        {
            // The rules match the decimal overload, minus null handling. A NaN operand makes Equal
            // false and Not_Equal true, even against another NaN.
            if (Operator.IsIn(OperatorEnum.Equal, OperatorEnum.Like))
                return MainValue == CompareTo;
            else if (Operator == OperatorEnum.Not_Equal)
                return MainValue != CompareTo;
            else if (Operator == OperatorEnum.Greater_Than)
                return MainValue >= CompareTo;
            else if (Operator == OperatorEnum.Less_Than)
                return MainValue <= CompareTo;
            else
                return false;
        }

        public static bool CompareNumeric(long? MainValue, string Operator, long? CompareTo)
        {
            return CompareNumeric(MainValue, FromString(Operator), CompareTo);
        }

        public static bool CompareNumeric(long? MainValue, OperatorEnum Operator, long? CompareTo)
        {
            // As in the decimal overload, null becomes 0 before comparing.
            if (!MainValue.HasValue)
                MainValue = 0;
            if (!CompareTo.HasValue)
                CompareTo = 0;
            if (Operator.IsIn(OperatorEnum.Equal, OperatorEnum.Like))
                return MainValue.Value == CompareTo.Value;
            else if (Operator == OperatorEnum.Not_Equal)
                return MainValue.Value != CompareTo.Value;
            else if (Operator == OperatorEnum.Greater_Than)
                return MainValue.Value >= CompareTo.Value;
            else if (Operator == OperatorEnum.Less_Than)
                return MainValue.Value <= CompareTo.Value;
            else
                return false;
        }
        public static bool CompareDate(DateTime? MainValue, string Operator, DateTime? CompareTo, bool CompareTimes = true)
        {
            return CompareDate(MainValue, FromString(Operator), CompareTo, CompareTimes);
        }

        public static bool CompareDate(DateTime? MainValue, OperatorEnum Operator, DateTime? CompareTo, bool CompareTimes = true)
        {
            // DateTime.Now only gives M and C a value. Every branch checks HasValue before it uses
            // them, so a missing date never compares as the current time.
            DateTime M = MainValue.HasValue ? MainValue.Value : DateTime.Now;
            // With CompareTimes false, both sides pass through DateOnly before any operator is
            // applied.
            if (!CompareTimes)
                M = M.DateOnly();
            DateTime C = CompareTo.HasValue ? CompareTo.Value : DateTime.Now;
            if (!CompareTimes)
                C = C.DateOnly();

            // Two nulls are equal, and a null and a date are unequal. A null counts as earlier
            // than any date, so Greater_Than holds when only MainValue is set, Less_Than holds
            // when only CompareTo is set, and both are false for two nulls.
            if (Operator.IsIn(OperatorEnum.Equal, OperatorEnum.Like))
                return MainValue.HasValue == CompareTo.HasValue && (!MainValue.HasValue || (M == C));
            else if (Operator == OperatorEnum.Not_Equal)
                return MainValue.HasValue != CompareTo.HasValue || (MainValue.HasValue && M != C);
            else if (Operator == OperatorEnum.Greater_Than)
            {
                if (MainValue.HasValue && CompareTo.HasValue)
                    return M >= C;
                else if (MainValue.HasValue)
                    return true;
            }
            else if (Operator == OperatorEnum.Less_Than)
            {
                if (MainValue.HasValue && CompareTo.HasValue)
                    return M <= C;
                else if (CompareTo.HasValue)
                    return true;
            }
            return false;
        }

        public static bool CompareDate(string MainValue, string Operator, string CompareTo, string Format = "", bool CompareTimes = true)
        {
            // Both strings are parsed with the same Format, and any null result follows the null
            // rules of the OperatorEnum overload.
            return CompareDate(DateFromString(MainValue, Format), Operator, DateFromString(CompareTo, Format), CompareTimes);
        }

        public static bool CompareDate(DateTime? MainValue, string Operator, string CompareTo, string Format = "", bool CompareTimes = true)
        {
            // Only the string side is parsed; the DateTime? value passes through unchanged.
            return CompareDate(MainValue, Operator, DateFromString(CompareTo, Format), CompareTimes);
        }

        public static bool CompareDate(string MainValue, string Operator, DateTime? CompareTo, string Format = "", bool CompareTimes = true)
        {
            return CompareDate(DateFromString(MainValue, Format), Operator, CompareTo, CompareTimes);
        }

        public static bool CompareString(string MainValue, string Operator, string CompareTo, bool IgnoreCase = false, bool TrimFirst = true, bool IsStartEndsWith = true)
        {
            return CompareString(MainValue, FromString(Operator), CompareTo, IgnoreCase, TrimFirst, IsStartEndsWith);
        }

        public static bool CompareString(string MainValue, OperatorEnum Operator, string CompareTo, bool IgnoreCase = false, bool TrimFirst = true, bool IsStartEndsWith = true)
        {
            // The inputs go through OnEmpty and then the optional Trim and ToLower before any
            // operator runs. With IgnoreCase set, "  Abc " therefore equals "abc".
            MainValue = MainValue.OnEmpty("");
            CompareTo = CompareTo.OnEmpty("");
            if (TrimFirst)
            {
                MainValue = MainValue.Trim();
                CompareTo = CompareTo.Trim();
            }
            if (IgnoreCase)
            {
                MainValue = MainValue.ToLower();
                CompareTo = CompareTo.ToLower();
            }
            if (Operator == OperatorEnum.Equal)
            {
                return MainValue == CompareTo;
            }
            else if (Operator == OperatorEnum.Not_Equal)
            {
                return MainValue != CompareTo;
            }
            else if (Operator.IsIn(OperatorEnum.Greater_Than, OperatorEnum.Less_Than))
            {
                // With IsStartEndsWith, which is the default, Greater_Than means MainValue starts
                // with CompareTo and Less_Than means it ends with it. Otherwise an
                // invariant-culture StringSort comparison decides. Here the test is strict, so
                // equal strings fall through to false.
                if (!IsStartEndsWith)
                {
                    int i = String.Compare(MainValue, CompareTo, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.CompareOptions.StringSort);
                    if (Operator == OperatorEnum.Less_Than && i < 0)
                    {
                        return true;
                    }
                    else if (Operator == OperatorEnum.Greater_Than && i > 0)
                    {
                        return true;
                    }
                }
                else
                {
                    if (Operator == OperatorEnum.Greater_Than)
                        return MainValue.StartsWith(CompareTo);
                    else
                        return MainValue.EndsWith(CompareTo);
                }
            }
            else if (Operator == OperatorEnum.Like)
            {
                // CompareTo serves as the pattern, after any trimming and lower-casing above.
                return Like(MainValue, CompareTo);
            }
            // None, and any ordering test that did not hold, end here as false.
            return false;
        }
    }
}
