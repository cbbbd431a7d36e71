// Stand-in for SQL Server: value conversions between SQLite storage, .NET values and T-SQL semantics.
using System;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    public static class Values
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        /// <summary>Dates of every type (date included) are stored in SQLite in this one sortable text form, so that
        /// they compare as text whatever form they came in.</summary>
        public static string FormatDate(DateTime d)
        {
            return d.ToString(d.Ticks % TimeSpan.TicksPerMillisecond != 0 ? "yyyy-MM-dd HH:mm:ss.fffffff" : "yyyy-MM-dd HH:mm:ss.fff", Inv);
        }

        /// <summary>A .NET value as SQLite stores it.</summary>
        public static object ToStorage(object v)
        {
            if (v == null || v is DBNull) return DBNull.Value;
            switch (v)
            {
                case bool b: return b ? 1L : 0L;
                case DateTime d: return FormatDate(d);
                case DateTimeOffset o: return FormatDate(o.DateTime);
                case TimeSpan t: return t.ToString("c", Inv);
                case Guid g: return g.ToString().ToUpperInvariant();
                case decimal m: return m == Math.Truncate(m) && Math.Abs(m) < long.MaxValue ? (object)(long)m : (object)(double)m;
                case byte _: case short _: case int _: case sbyte _: case ushort _: case uint _: return Convert.ToInt64(v, Inv);
                case float f: return (double)f;
            }
            return v;
        }

        public static long ToInt64(object v)
        {
            switch (v)
            {
                case long l: return l;
                case int i: return i;
                case bool b: return b ? 1 : 0;
                case double d: return (long)Math.Truncate(d);
                case decimal m: return (long)Math.Truncate(m);
                case string s:
                    s = s.Trim();
                    if (long.TryParse(s, NumberStyles.Integer, Inv, out var r)) return r;
                    if (decimal.TryParse(s, NumberStyles.Float, Inv, out _) && s.IndexOfAny(new[] { 'e', 'E' }) < 0 && s.Contains('.'))
                        throw new TsqlException(245, "Conversion failed when converting the varchar value '" + s + "' to data type int.");
                    if (s.Length == 0) return 0;
                    throw new TsqlException(245, "Conversion failed when converting the varchar value '" + s + "' to data type int.");
            }
            return Convert.ToInt64(v, Inv);
        }

        public static bool ToBool(object v)
        {
            if (v is string s)
            {
                s = s.Trim();
                if (s.Equals("true", StringComparison.OrdinalIgnoreCase)) return true;
                if (s.Equals("false", StringComparison.OrdinalIgnoreCase)) return false;
            }
            return ToDouble(v) != 0;
        }

        public static double ToDouble(object v)
        {
            switch (v)
            {
                case double d: return d;
                case long l: return l;
                case decimal m: return (double)m;
                case bool b: return b ? 1 : 0;
                case string s:
                    s = s.Trim();
                    if (s.Length == 0) return 0;
                    if (double.TryParse(s, NumberStyles.Float, Inv, out var r)) return r;
                    throw new TsqlException(8114, "Error converting data type varchar to float.");
            }
            return Convert.ToDouble(v, Inv);
        }

        public static decimal ToDecimal(object v)
        {
            switch (v)
            {
                case decimal m: return m;
                case long l: return l;
                case double d:
                    // SQLite keeps decimals as doubles: take the shortest decimal that reads back as the same double.
                    return decimal.Parse(d.ToString("R", Inv), NumberStyles.Float, Inv);
                case bool b: return b ? 1 : 0;
                case string s:
                    s = s.Trim();
                    // An empty or blank string gives 0 here, whereas SQL Server raises error 8114
                    // when it converts an empty string to decimal or numeric.
                    if (s.Length == 0) return 0;
                    if (decimal.TryParse(s, NumberStyles.Float, Inv, out var r)) return r;
                    throw new TsqlException(8114, "Error converting data type varchar to numeric.");
            }
            return Convert.ToDecimal(v, Inv);
        }

        public static DateTime ToDateTime(object v)
        {
            switch (v)
            {
                case DateTime d: return d;
                case string s: return ParseDate(s, "mdy");
                case long l: return new DateTime(1900, 1, 1).AddDays(l);
                case double d: return new DateTime(1900, 1, 1).AddDays(d);
            }
            return Convert.ToDateTime(v, Inv);
        }

        public static TimeSpan ToTimeSpan(object v)
        {
            if (v is TimeSpan t) return t;
            if (v is string s && TimeSpan.TryParse(s, Inv, out var r)) return r;
            return ToDateTime(v).TimeOfDay;
        }

        public static Guid ToGuid(object v)
        {
            if (v is Guid g) return g;
            if (v is byte[] b && b.Length == 16) return new Guid(b);
            if (Guid.TryParse(ToStringValue(v), out var r)) return r;
            throw new TsqlException(8169, "Conversion failed when converting from a character string to uniqueidentifier.");
        }

        public static byte[] ToBytes(object v)
        {
            if (v is byte[] b) return b;
            if (v is string s) return Encoding.GetEncoding(1252).GetBytes(s);
            // A long's eight bytes come in the machine's order, low byte first on little-endian
            // hardware, so 1 gives 01 00 00 00 00 00 00 00. SQL Server casts bigint 1 to
            // 0x0000000000000001.
            if (v is long l) return BitConverter.GetBytes(l);
            // Every other type, int and decimal included, gives no bytes here, whereas SQL Server
            // converts them to their binary form.
            return new byte[0];
        }

        public static string ToStringValue(object v)
        {
            switch (v)
            {
                case null: return null;
                case string s: return s;
                case double d: return FormatFloat(d);
                case decimal m: return m.ToString(Inv);
                // A datetime gives the sortable yyyy-MM-dd HH:mm:ss.fff text here, whereas SQL
                // Server's default datetime-to-varchar conversion gives the form Mar  4 2020
                // 10:00AM.
                case DateTime dt: return FormatDate(dt);
                case bool b: return b ? "1" : "0";
                case byte[] bytes: return Encoding.GetEncoding(1252).GetString(bytes);
            }
            return Convert.ToString(v, Inv);
        }

        public static string FormatFloat(double d)
        {
            // Here 1234567.0 gives 1234567, whereas SQL Server's default float-to-varchar
            // conversion keeps six digits and gives 1.23457e+006.
            if (d == Math.Truncate(d) && Math.Abs(d) < 1e15) return ((long)d).ToString(Inv);
            return d.ToString("R", Inv);
        }

        static readonly Regex IsoRx = new Regex(@"^\s*(\d{4})-?(\d{2})-?(\d{2})(?:[ T](\d{1,2}):(\d{2})(?::(\d{2})(?:[.,](\d{1,7}))?)?\s*(AM|PM)?)?\s*Z?\s*$", RegexOptions.IgnoreCase);
        static readonly Regex PartsRx = new Regex(@"^\s*(\d{1,4})[/.\-](\d{1,2})[/.\-](\d{1,4})(?:\s+(\d{1,2}):(\d{2})(?::(\d{2})(?:[.:](\d{1,7}))?)?\s*(AM|PM)?)?\s*$", RegexOptions.IgnoreCase);
        static readonly Regex TimeRx = new Regex(@"^\s*(\d{1,2}):(\d{2})(?::(\d{2})(?:[.](\d{1,7}))?)?\s*(AM|PM)?\s*$", RegexOptions.IgnoreCase);

        /// <summary>Reads a date string the way SQL Server does under the given DATEFORMAT (mdy, dmy, ymd ...).</summary>
        public static DateTime ParseDate(string s, string dateFormat)
        {
            if (TryParseDate(s, dateFormat, out var d)) return d;
            throw new TsqlException(241, "Conversion failed when converting date and/or time from character string.");
        }

        public static bool TryParseDate(string s, string dateFormat, out DateTime result)
        {
            result = default(DateTime);
            if (s == null) return false;
            if (s.Trim().Length == 0) { result = new DateTime(1900, 1, 1); return true; }
            // A four-digit year then month and day, dashed or not, is read as year-month-day under
            // every dateFormat here. SQL Server's datetime type reads a dashed date without a T,
            // such as 2020-03-04, as year-day-month under dmy, giving 3 April rather than 4 March.
            var m = IsoRx.Match(s);
            int y, mo, d;
            if (m.Success)
            {
                y = int.Parse(m.Groups[1].Value); mo = int.Parse(m.Groups[2].Value); d = int.Parse(m.Groups[3].Value);
                return Build(y, mo, d, m.Groups[4], m.Groups[5], m.Groups[6], m.Groups[7], m.Groups[8], out result);
            }
            m = PartsRx.Match(s);
            if (m.Success)
            {
                int a = int.Parse(m.Groups[1].Value), b = int.Parse(m.Groups[2].Value), c = int.Parse(m.Groups[3].Value);
                if (m.Groups[1].Value.Length == 4) { y = a; mo = b; d = c; }
                else
                {
                    switch ((dateFormat ?? "mdy").ToLowerInvariant())
                    {
                        case "dmy": d = a; mo = b; y = c; break;
                        case "ymd": y = a; mo = b; d = c; break;
                        case "ydm": y = a; d = b; mo = c; break;
                        case "myd": mo = a; y = b; d = c; break;
                        case "dym": d = a; y = b; mo = c; break;
                        default: mo = a; d = b; y = c; break;
                    }
                    if (y < 100) y += y < 50 ? 2000 : 1900;
                }
                return Build(y, mo, d, m.Groups[4], m.Groups[5], m.Groups[6], m.Groups[7], m.Groups[8], out result);
            }
            m = TimeRx.Match(s);
            if (m.Success)
                return Build(1900, 1, 1, m.Groups[1], m.Groups[2], m.Groups[3], m.Groups[4], m.Groups[5], out result);
            return DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, out result);
        }

        static bool Build(int y, int mo, int d, Group h, Group mi, Group se, Group fr, Group ampm, out DateTime result)
        {
            result = default(DateTime);
            if (y < 1 || y > 9999 || mo < 1 || mo > 12 || d < 1 || d > DateTime.DaysInMonth(y, mo)) return false;
            int hh = h.Success ? int.Parse(h.Value) : 0, mm = mi.Success ? int.Parse(mi.Value) : 0, ss = se.Success ? int.Parse(se.Value) : 0;
            if (ampm.Success)
            {
                bool pm = ampm.Value.Equals("PM", StringComparison.OrdinalIgnoreCase);
                if (hh == 12) hh = 0;
                if (pm) hh += 12;
            }
            if (hh > 23 || mm > 59 || ss > 59) return false;
            long ticks = 0;
            if (fr.Success) ticks = long.Parse(fr.Value.PadRight(7, '0'));
            result = new DateTime(y, mo, d, hh, mm, ss).AddTicks(ticks);
            return true;
        }

        /// <summary>Rounds a datetime to SQL Server's 1/300 s.</summary>
        public static DateTime RoundDateTime(DateTime d)
        {
            long ticks = (long)Math.Round(d.TimeOfDay.Ticks / (double)TimeSpan.TicksPerSecond * 300.0);
            return d.Date.AddTicks((long)Math.Round(ticks * TimeSpan.TicksPerSecond / 300.0));
        }
    }
}
