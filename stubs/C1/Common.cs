// Stand-in for ComponentOne (shared helper): type-tolerant value comparison used by the grid and the data views.
using System;
using System.Globalization;

namespace C1
{
    internal static class Vals
    {
        internal static bool IsNull(object v) => v == null || v is DBNull;

        internal static bool IsNum(object v) =>
            v is int || v is long || v is short || v is byte || v is decimal || v is double || v is float
            || v is uint || v is ulong || v is ushort || v is sbyte;

        // Numbers compare by value whatever their CLR type; strings ignore case.
        internal static bool Eq(object a, object b)
        {
            if (IsNull(a) || IsNull(b)) return IsNull(a) && IsNull(b);
            if (IsNum(a) && IsNum(b)) return Convert.ToDecimal(a) == Convert.ToDecimal(b);
            if (a is string sa && b is string sb) return string.Equals(sa, sb, StringComparison.CurrentCultureIgnoreCase);
            if (a.Equals(b)) return true;
            if (IsNum(a) && b is string s1) return decimal.TryParse(s1, NumberStyles.Any, CultureInfo.CurrentCulture, out var d1) && d1 == Convert.ToDecimal(a);
            if (IsNum(b) && a is string s2) return decimal.TryParse(s2, NumberStyles.Any, CultureInfo.CurrentCulture, out var d2) && d2 == Convert.ToDecimal(b);
            return false;
        }

        // Empty values sort first, then numbers, dates and booleans by value, and text by the current culture.
        internal static int Cmp(object a, object b)
        {
            bool na = IsNull(a) || (a is string s0 && s0.Length == 0), nb = IsNull(b) || (b is string s9 && s9.Length == 0);
            if (na || nb) return na == nb ? 0 : na ? -1 : 1;
            if (IsNum(a) && IsNum(b))
            {
                if (a is double || a is float || b is double || b is float) return Convert.ToDouble(a).CompareTo(Convert.ToDouble(b));
                return Convert.ToDecimal(a).CompareTo(Convert.ToDecimal(b));
            }
            if (a is DateTime da && b is DateTime db) return da.CompareTo(db);
            if (a is bool ba && b is bool bb) return ba.CompareTo(bb);
            if (a.GetType() == b.GetType() && a is IComparable ca && !(a is string)) return ca.CompareTo(b);
            return string.Compare(Convert.ToString(a, CultureInfo.CurrentCulture), Convert.ToString(b, CultureInfo.CurrentCulture), StringComparison.CurrentCulture);
        }

        // A dictionary key that equal values share (1 = 1L = 1.0m, case ignored).
        internal static string Key(object v)
        {
            if (IsNull(v)) return "\0";
            if (IsNum(v))
            {
                var s = Convert.ToDecimal(v).ToString(CultureInfo.InvariantCulture);
                return "n" + (s.IndexOf('.') >= 0 ? s.TrimEnd('0').TrimEnd('.') : s);
            }
            if (v is DateTime d) return "d" + d.Ticks;
            return "s" + Convert.ToString(v, CultureInfo.InvariantCulture).ToLowerInvariant();
        }
    }
}
