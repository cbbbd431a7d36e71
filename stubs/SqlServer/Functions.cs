// Stand-in for SQL Server: T-SQL built-in functions (CONVERT with styles, ISNULL, DATEADD ...) as SQLite
// functions, and the case-insensitive collation SQL Server databases use by default.
using System;
using System.Globalization;
using System.Linq;
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    public static class Functions
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        static readonly CompareInfo Cmp = CultureInfo.InvariantCulture.CompareInfo;
        static readonly string[] Months = { "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec" };

        public const string ErrorTag = "TSQL#";

        static bool IsNull(object v) { return v == null || v is DBNull; }

        public static void Register(SqliteConnection c, Session s)
        {
            c.CreateCollation("TSQLCI", (a, b) => Cmp.Compare(a.TrimEnd(' '), b.TrimEnd(' '), CompareOptions.IgnoreCase));
            F(c, "t_objid", a => IsNull(a[0]) ? null : (object)Catalog.ObjectId(Str(a[0])));
            F(c, "t_typeinfo", a => Catalog.TypeInfo(Str(a[0]), Str(a[1])));
            F(c, "t_getdate", a => Values.FormatDate(Values.RoundDateTime(DateTime.Now)));
            F(c, "t_getutcdate", a => Values.FormatDate(Values.RoundDateTime(DateTime.UtcNow)));
            F(c, "t_sysdatetime", a => Values.FormatDate(DateTime.Now));
            F(c, "t_sysutcdatetime", a => Values.FormatDate(DateTime.UtcNow));
            F(c, "t_convert", a => Convert(s, Str(a[0]), a[1], a.Length > 2 && !IsNull(a[2]) ? (int)Values.ToInt64(a[2]) : -1, a.Length > 3 ? Str(a[3]) : null, a.Length > 4 && Values.ToBool(a[4])));
            F(c, "t_tonumber", a => a[0] is string str ? Convert(s, Str(a[1]), str, -1, "varchar", false) : a[0]);
            F(c, "t_add", a => Add(a[0], a[1], a.Length > 2 ? Str(a[2]) : null, a.Length > 3 ? Str(a[3]) : null));
            F(c, "t_sub", a => Sub(a[0], a[1], a.Length > 2 ? Str(a[2]) : null));
            // a third argument: an operand is of a type other than int (decimal, money, float), so no whole division
            F(c, "t_div", a =>
            {
                if (IsNull(a[0]) || IsNull(a[1])) return null;
                object x = a[0] is string xs ? NumberFromString(xs) : a[0], y = a[1] is string ys ? NumberFromString(ys) : a[1];
                if (Values.ToDouble(y) == 0) throw new TsqlException(8134, "Divide by zero error encountered.");
                if (x is long lx && y is long ly && a.Length < 3) return lx / ly;
                return Values.ToDouble(x) / Values.ToDouble(y);
            });
            F(c, "t_chklen", a =>
            {
                if (IsNull(a[0])) return null;
                string v = Values.ToStringValue(a[0]);
                if (v.TrimEnd(' ').Length > Values.ToInt64(a[1]))
                    throw new TsqlException(8152, "String or binary data would be truncated.");
                return a[0];
            });
            F(c, "t_len", a => IsNull(a[0]) ? null : (object)(long)Values.ToStringValue(a[0]).TrimEnd(' ').Length);
            // DATALENGTH here counts characters for any string, while SQL Server counts bytes, so
            // an nvarchar value gives two per character there: DATALENGTH(N'abc') is 6 in SQL
            // Server but 3 here.
            F(c, "t_datalength", a => IsNull(a[0]) ? null : (object)(long)(a[0] is byte[] b ? b.Length : Values.ToStringValue(a[0]).Length));
            F(c, "t_left", a => IsNull(a[0]) || IsNull(a[1]) ? null : Left(Values.ToStringValue(a[0]), (int)Values.ToInt64(a[1])));
            F(c, "t_right", a => IsNull(a[0]) || IsNull(a[1]) ? null : Right(Values.ToStringValue(a[0]), (int)Values.ToInt64(a[1])));
            F(c, "t_substring", a => IsNull(a[0]) || IsNull(a[1]) || IsNull(a[2]) ? null : Substring(Values.ToStringValue(a[0]), Values.ToInt64(a[1]), Values.ToInt64(a[2])));
            F(c, "t_charindex", a =>
            {
                if (IsNull(a[0]) || IsNull(a[1])) return null;
                string find = Values.ToStringValue(a[0]), str = Values.ToStringValue(a[1]);
                int start = a.Length > 2 && !IsNull(a[2]) ? Math.Max(1, (int)Values.ToInt64(a[2])) : 1;
                if (start > str.Length || find.Length == 0) return 0L;
                return (long)(Cmp.IndexOf(str, find, start - 1, CompareOptions.IgnoreCase) + 1);
            });
            F(c, "t_patindex", a => IsNull(a[0]) || IsNull(a[1]) ? null : (object)PatIndex(Str(a[0]), Values.ToStringValue(a[1])));
            F(c, "t_replicate", a => IsNull(a[0]) || IsNull(a[1]) ? null : (Values.ToInt64(a[1]) < 0 ? null : string.Concat(Enumerable.Repeat(Values.ToStringValue(a[0]), (int)Values.ToInt64(a[1])))));
            F(c, "t_space", a => IsNull(a[0]) ? null : new string(' ', (int)Math.Max(0, Values.ToInt64(a[0]))));
            F(c, "t_str", a =>
            {
                if (IsNull(a[0])) return null;
                int len = a.Length > 1 ? (int)Values.ToInt64(a[1]) : 10, dec = a.Length > 2 ? (int)Values.ToInt64(a[2]) : 0;
                string r = Math.Round(Values.ToDecimal(a[0]), dec, MidpointRounding.AwayFromZero).ToString("F" + dec, Inv);
                return r.Length > len ? new string('*', len) : r.PadLeft(len);
            });
            F(c, "t_stuff", a =>
            {
                if (IsNull(a[0]) || IsNull(a[1]) || IsNull(a[2])) return null;
                string str = Values.ToStringValue(a[0]); int start = (int)Values.ToInt64(a[1]), len = (int)Values.ToInt64(a[2]);
                if (start < 1 || start > str.Length + 1 || len < 0) return null;
                len = Math.Min(len, str.Length - start + 1);
                return str.Substring(0, start - 1) + (IsNull(a[3]) ? "" : Values.ToStringValue(a[3])) + str.Substring(start - 1 + len);
            });
            F(c, "t_quotename", a =>
            {
                if (IsNull(a[0])) return null;
                string v = Values.ToStringValue(a[0]), q = a.Length > 1 && !IsNull(a[1]) ? Values.ToStringValue(a[1]) : "[";
                int k = q.Length == 1 ? "[]()<>{}\"'`".IndexOf(q[0]) : -1;
                if (k < 0 || v.Length > 128) return null;
                char open = k < 8 ? "[]()<>{}"[k & ~1] : q[0], close = k < 8 ? "[]()<>{}"[k | 1] : q[0];
                return open + v.Replace(close.ToString(), new string(close, 2)) + close;
            });
            F(c, "t_processes", a => Session.Processes(s.Server));
            // the pages (8 KB) of the database's file, or of its log (the SQLite write-ahead log)
            F(c, "t_fileproperty", a =>
            {
                string file = Str(a[0]), path = s.Server.PathOf(s.Database);
                if (!"SpaceUsed".Equals(Str(a[1]), StringComparison.OrdinalIgnoreCase)) return null;
                if (file != null && file.Equals(s.Database + "_log", StringComparison.OrdinalIgnoreCase)) path += "-wal";
                else if (!s.Database.Equals(file, StringComparison.OrdinalIgnoreCase)) return null;
                return System.IO.File.Exists(path) ? new System.IO.FileInfo(path).Length / 8192 : 0L;
            });
            F(c, "t_reverse", a => IsNull(a[0]) ? null : new string(Values.ToStringValue(a[0]).Reverse().ToArray()));
            F(c, "t_ltrim", a => IsNull(a[0]) ? null : Values.ToStringValue(a[0]).TrimStart(' '));
            F(c, "t_rtrim", a => IsNull(a[0]) ? null : Values.ToStringValue(a[0]).TrimEnd(' '));
            F(c, "t_trim", a => IsNull(a[0]) ? null : Values.ToStringValue(a[0]).Trim(' '));
            F(c, "t_upper", a => IsNull(a[0]) ? null : Values.ToStringValue(a[0]).ToUpperInvariant());
            F(c, "t_lower", a => IsNull(a[0]) ? null : Values.ToStringValue(a[0]).ToLowerInvariant());
            F(c, "t_replace", a =>
            {
                if (IsNull(a[0]) || IsNull(a[1]) || IsNull(a[2])) return null;
                string str = Values.ToStringValue(a[0]), find = Values.ToStringValue(a[1]);
                return find.Length == 0 ? str : str.Replace(find, Values.ToStringValue(a[2]), StringComparison.OrdinalIgnoreCase);
            });
            // SQL Server's CHAR returns NULL for a code outside 0 to 255. Here the unchecked byte
            // cast wraps instead, so 256 gives the character for 0 and 300 the one for 44.
            F(c, "t_char", a => IsNull(a[0]) ? null : Encoding.GetEncoding(1252).GetString(new[] { (byte)Values.ToInt64(a[0]) }));
            F(c, "t_nchar", a => IsNull(a[0]) ? null : ((char)Values.ToInt64(a[0])).ToString());
            F(c, "t_ascii", a => IsNull(a[0]) || Values.ToStringValue(a[0]).Length == 0 ? null : (object)(long)Encoding.GetEncoding(1252).GetBytes(Values.ToStringValue(a[0]).Substring(0, 1))[0]);
            F(c, "t_unicode", a => IsNull(a[0]) || Values.ToStringValue(a[0]).Length == 0 ? null : (object)(long)Values.ToStringValue(a[0])[0]);
            F(c, "t_concat", a => string.Concat(a.Select(x => IsNull(x) ? "" : Values.ToStringValue(x))));
            F(c, "t_newid", a => Guid.NewGuid().ToString().ToUpperInvariant());
            // SQL Server's ISNUMERIC gives 1 for strings with a dollar sign such as '$12'. The
            // invariant culture's currency symbol is ¤, not $, so such strings give 0 here. Any
            // non-string argument gives 1 without a check.
            F(c, "t_isnumeric", a => IsNull(a[0]) ? 0L : a[0] is string str ? (decimal.TryParse(str.Trim(), NumberStyles.Float | NumberStyles.AllowCurrencySymbol, Inv, out _) ? 1L : 0L) : 1L);
            F(c, "t_isdate", a => IsNull(a[0]) ? 0L : Values.TryParseDate(Values.ToStringValue(a[0]), s.DateFormat, out _) && Values.ToStringValue(a[0]).Trim().Length > 0 ? 1L : 0L);
            F(c, "t_dateadd", a => IsNull(a[1]) || IsNull(a[2]) ? null : Values.FormatDate(DateAdd(Str(a[0]), Values.ToDouble(a[1]), Date(s, a[2]))));
            F(c, "t_datediff", a => IsNull(a[1]) || IsNull(a[2]) ? null : (object)DateDiff(Str(a[0]), Date(s, a[1]), Date(s, a[2])));
            F(c, "t_datepart", a => IsNull(a[1]) ? null : (object)DatePart(Str(a[0]), Date(s, a[1])));
            F(c, "t_datename", a => IsNull(a[1]) ? null : DateName(Str(a[0]), Date(s, a[1])));
            F(c, "t_year", a => IsNull(a[0]) ? null : (object)(long)Date(s, a[0]).Year);
            F(c, "t_month", a => IsNull(a[0]) ? null : (object)(long)Date(s, a[0]).Month);
            F(c, "t_day", a => IsNull(a[0]) ? null : (object)(long)Date(s, a[0]).Day);
            F(c, "t_eomonth", a =>
            {
                if (IsNull(a[0])) return null;
                var d = Date(s, a[0]);
                if (a.Length > 1 && !IsNull(a[1])) d = d.AddMonths((int)Values.ToInt64(a[1]));
                return Values.FormatDate(new DateTime(d.Year, d.Month, DateTime.DaysInMonth(d.Year, d.Month)));
            });
            F(c, "t_datefromparts", a => a.Any(IsNull) ? null : Values.FormatDate(new DateTime((int)Values.ToInt64(a[0]), (int)Values.ToInt64(a[1]), (int)Values.ToInt64(a[2]))));
            F(c, "t_round", a =>
            {
                if (IsNull(a[0])) return null;
                int n = a.Length > 1 ? (int)Values.ToInt64(a[1]) : 0;
                bool trunc = a.Length > 2 && !IsNull(a[2]) && Values.ToInt64(a[2]) != 0;
                if (a[0] is long l && n >= 0) return l;
                decimal d = Values.ToDecimal(a[0]);
                decimal f = 1; for (int i = 0; i < Math.Abs(n); i++) f *= 10;
                decimal r = n >= 0
                    ? (trunc ? Math.Truncate(d * f) / f : Math.Round(d, n, MidpointRounding.AwayFromZero))
                    : (trunc ? Math.Truncate(d / f) * f : Math.Round(d / f, 0, MidpointRounding.AwayFromZero) * f);
                return a[0] is long ? (object)(long)r : (double)r;
            });
            F(c, "t_floor", a => IsNull(a[0]) ? null : a[0] is long ? a[0] : (object)Math.Floor(Values.ToDouble(a[0])));
            F(c, "t_ceiling", a => IsNull(a[0]) ? null : a[0] is long ? a[0] : (object)Math.Ceiling(Values.ToDouble(a[0])));
            // SQL Server returns POWER in the type of its first argument, so POWER(2, -1) is 0
            // there. Here the result is always a double, 0.5 for the same call.
            F(c, "t_power", a => IsNull(a[0]) || IsNull(a[1]) ? null : (object)Math.Pow(Values.ToDouble(a[0]), Values.ToDouble(a[1])));
            F(c, "t_sqrt", a => IsNull(a[0]) ? null : (object)Math.Sqrt(Values.ToDouble(a[0])));
            F(c, "t_square", a => IsNull(a[0]) ? null : (object)(Values.ToDouble(a[0]) * Values.ToDouble(a[0])));
            F(c, "t_sign", a => IsNull(a[0]) ? null : (object)(long)Math.Sign(Values.ToDouble(a[0])));
            // SQL Server's LOG takes an optional second argument as the base. This stub reads only
            // the first argument and always gives the natural logarithm.
            F(c, "t_log", a => IsNull(a[0]) ? null : (object)Math.Log(Values.ToDouble(a[0])));
            F(c, "t_log10", a => IsNull(a[0]) ? null : (object)Math.Log10(Values.ToDouble(a[0])));
            F(c, "t_exp", a => IsNull(a[0]) ? null : (object)Math.Exp(Values.ToDouble(a[0])));
            F(c, "t_pi", a => Math.PI);
            // Each call draws from a new Random and ignores any argument. SQL Server's RAND(seed)
            // gives the same value for the same seed.
            F(c, "t_rand", a => new Random().NextDouble());
            // SQL Server's DB_NAME(id) names the database with that id. This stub ignores any
            // argument and always gives the session's current database.
            F(c, "t_db_name", a => s.Database);
            F(c, "t_db_id", a => (long)s.Server.DatabaseId(a.Length > 0 && !IsNull(a[0]) ? Str(a[0]) : s.Database));
            // USER_NAME and SUSER_SNAME give fixed names here and ignore any argument. SQL Server
            // returns the name for the given id, or the current login or user when called without
            // one.
            F(c, "t_user_name", a => "dbo");
            F(c, "t_suser_sname", a => "sa");
            F(c, "t_host_name", a => Environment.MachineName);
            F(c, "t_app_name", a => "");
            F(c, "t_serverproperty", a => ServerProperty(Str(a[0])));
            // SQL Server's DATABASEPROPERTYEX looks up the database named in the first argument
            // and answers many properties. This stub ignores the name, answers only Collation and
            // Status with fixed values, and gives null for every other property.
            F(c, "t_databasepropertyex", a => Str(a[1]).Equals("Collation", StringComparison.OrdinalIgnoreCase) ? "Latin1_General_CI_AS" : Str(a[1]).Equals("Status", StringComparison.OrdinalIgnoreCase) ? "ONLINE" : null);
            F(c, "t_error", a => throw new TsqlException(50000, Str(a[0])));
            F(c, "t_udf", a => s.CallScalarFunction(Str(a[0]), a.Skip(1).ToArray()));
        }

        static void F(SqliteConnection c, string name, Func<object[], object> f)
        {
            c.CreateFunction<object>(name, args =>
            {
                try { return f(args) ?? DBNull.Value; }
                // SQLite keeps only the message of an error raised in a function: carry the number in it
                catch (TsqlException e) { throw new InvalidOperationException(ErrorTag + e.Number + "#" + e.Class + "#" + e.Message); }
            }, false);
        }

        static string Str(object v) { return IsNull(v) ? null : Values.ToStringValue(v); }

        public static object ServerProperty(string p)
        {
            // SQL Server reports the real instance's values. This stub returns fixed strings and
            // numbers, so SERVERPROPERTY('ServerName') always gives the same name, whatever
            // machine runs it.
            switch ((p ?? "").ToLowerInvariant())
            {
                case "engineedition": return 3L;
                case "edition": return "Developer Edition (64-bit)";
                case "productversion": return "15.0.4096.0";
                case "productlevel": return "RTM";
                case "servername": case "machinename": return "SQLSTANDIN";
                case "collation": return "Latin1_General_CI_AS";
                case "isintegratedsecurityonly": return 0L;
                case "instancename": return null;
                default: return null;
            }
        }

        static DateTime Date(Session s, object v)
        {
            if (v is string str) return Values.ParseDate(str, s.DateFormat);
            return Values.ToDateTime(v);
        }

        public static bool LooksLikeStoredDate(object v)
        {
            return v is string s && s.Length >= 10 && s.Length <= 27 && s[4] == '-' && s[7] == '-' && char.IsDigit(s[0]) && char.IsDigit(s[9])
                && (s.Length == 10 || s[10] == ' ');
        }

        static object Add(object a, object b, string ta, string tb)
        {
            if (IsNull(a) || IsNull(b)) return null;
            SqlType sa = SqlType.Parse(ta), sb = SqlType.Parse(tb);
            bool aStr = a is string && (sa == null || sa.IsString), bStr = b is string && (sb == null || sb.IsString);
            bool aDate = (sa != null && sa.IsDate) || (sa == null && LooksLikeStoredDate(a));
            bool bDate = (sb != null && sb.IsDate) || (sb == null && LooksLikeStoredDate(b));
            if (aDate && !bStr && !bDate) return Values.FormatDate(Values.ToDateTime(a).AddDays(Values.ToDouble(b)));
            if (bDate && !aStr && !aDate) return Values.FormatDate(Values.ToDateTime(b).AddDays(Values.ToDouble(a)));
            if (aDate && bDate) return Values.FormatDate(Values.ToDateTime(a).AddTicks((Values.ToDateTime(b) - new DateTime(1900, 1, 1)).Ticks));
            if ((a is string || (sa != null && sa.IsString)) && (b is string || (sb != null && sb.IsString)))
                return Values.ToStringValue(a) + Values.ToStringValue(b);
            if (a is byte[] || b is byte[]) return Values.ToBytes(a).Concat(Values.ToBytes(b)).ToArray();
            return Arith(a, b, 1);
        }

        static object Sub(object a, object b, string ta)
        {
            if (IsNull(a) || IsNull(b)) return null;
            SqlType sa = SqlType.Parse(ta);
            bool aDate = (sa != null && sa.IsDate) || (sa == null && LooksLikeStoredDate(a));
            if (aDate)
            {
                if (LooksLikeStoredDate(b)) return Values.FormatDate(new DateTime(1900, 1, 1).AddTicks((Values.ToDateTime(a) - Values.ToDateTime(b)).Ticks));
                return Values.FormatDate(Values.ToDateTime(a).AddDays(-Values.ToDouble(b)));
            }
            return Arith(a, b, -1);
        }

        static object Arith(object a, object b, int sign)
        {
            if (a is string sa) a = NumberFromString(sa);
            if (b is string sb) b = NumberFromString(sb);
            if (a is long la && b is long lb) return sign > 0 ? la + lb : la - lb;
            return sign > 0 ? Values.ToDouble(a) + Values.ToDouble(b) : Values.ToDouble(a) - Values.ToDouble(b);
        }

        static object NumberFromString(string s)
        {
            s = s.Trim();
            if (long.TryParse(s, NumberStyles.Integer, Inv, out var l)) return l;
            if (double.TryParse(s, NumberStyles.Float, Inv, out var d)) return d;
            throw new TsqlException(245, "Conversion failed when converting the varchar value '" + s + "' to data type int.");
        }

        static string Left(string s, int n) { if (n < 0) throw new TsqlException(536, "Invalid length parameter passed to the left function."); return n >= s.Length ? s : s.Substring(0, n); }
        static string Right(string s, int n) { if (n < 0) throw new TsqlException(536, "Invalid length parameter passed to the right function."); return n >= s.Length ? s : s.Substring(s.Length - n); }

        static string Substring(string s, long start, long len)
        {
            if (len < 0) throw new TsqlException(537, "Invalid length parameter passed to the LEFT or SUBSTRING function.");
            long end = start + len; // exclusive, 1-based
            long from = Math.Max(start, 1), to = Math.Min(end, s.Length + 1);
            if (to <= from) return "";
            return s.Substring((int)from - 1, (int)(to - from));
        }

        static long PatIndex(string pattern, string s)
        {
            // T-SQL LIKE pattern → regex (%, _, [..])
            var sb = new StringBuilder();
            bool anchoredStart = !pattern.StartsWith("%"), anchoredEnd = !pattern.EndsWith("%");
            string p = pattern.Trim('%');
            for (int i = 0; i < p.Length; i++)
            {
                char ch = p[i];
                if (ch == '%') sb.Append(".*");
                else if (ch == '_') sb.Append('.');
                else if (ch == '[') { int j = p.IndexOf(']', i); if (j < 0) { sb.Append("\\["); continue; } string cls = p.Substring(i + 1, j - i - 1); sb.Append('[').Append(cls.StartsWith("^") ? cls : cls.Replace("\\", "\\\\")).Append(']'); i = j; }
                else sb.Append(System.Text.RegularExpressions.Regex.Escape(ch.ToString()));
            }
            string rx = (anchoredStart ? "^" : "") + sb + (anchoredEnd ? "$" : "");
            var m = System.Text.RegularExpressions.Regex.Match(s, rx, System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.Singleline);
            return m.Success ? m.Index + 1 : 0;
        }

        static string Part(string p)
        {
            switch ((p ?? "").ToLowerInvariant())
            {
                case "yy": case "yyyy": case "year": return "year";
                case "qq": case "q": case "quarter": return "quarter";
                case "mm": case "m": case "month": return "month";
                case "dy": case "y": case "dayofyear": return "dayofyear";
                case "dd": case "d": case "day": return "day";
                case "wk": case "ww": case "week": return "week";
                case "dw": case "w": case "weekday": return "weekday";
                case "hh": case "hour": return "hour";
                case "mi": case "n": case "minute": return "minute";
                case "ss": case "s": case "second": return "second";
                case "ms": case "millisecond": return "millisecond";
                default: throw new TsqlException(155, "'" + p + "' is not a recognized datepart option.");
            }
        }

        static DateTime DateAdd(string part, double n, DateTime d)
        {
            int i = (int)n;
            switch (Part(part))
            {
                case "year": return d.AddYears(i);
                case "quarter": return d.AddMonths(3 * i);
                case "month": return d.AddMonths(i);
                case "dayofyear": case "day": case "weekday": return d.AddDays(i);
                case "week": return d.AddDays(7 * i);
                case "hour": return d.AddHours(i);
                case "minute": return d.AddMinutes(i);
                case "second": return d.AddSeconds(i);
                default: return d.AddMilliseconds(i);
            }
        }

        static long DateDiff(string part, DateTime a, DateTime b)
        {
            switch (Part(part))
            {
                case "year": return b.Year - a.Year;
                case "quarter": return (b.Year - a.Year) * 4 + (b.Month - 1) / 3 - (a.Month - 1) / 3;
                case "month": return (b.Year - a.Year) * 12 + b.Month - a.Month;
                case "dayofyear": case "day": case "weekday": return (long)(b.Date - a.Date).TotalDays;
                case "week": return ((long)(b.Date - a.Date).TotalDays + (int)a.DayOfWeek - (int)b.DayOfWeek) / 7;
                case "hour": return (long)Math.Floor((new DateTime(b.Year, b.Month, b.Day, b.Hour, 0, 0) - new DateTime(a.Year, a.Month, a.Day, a.Hour, 0, 0)).TotalHours);
                case "minute": return (long)Math.Floor((Trunc(b, TimeSpan.TicksPerMinute) - Trunc(a, TimeSpan.TicksPerMinute)).TotalMinutes);
                case "second": return (long)Math.Floor((Trunc(b, TimeSpan.TicksPerSecond) - Trunc(a, TimeSpan.TicksPerSecond)).TotalSeconds);
                default: return (long)(b - a).TotalMilliseconds;
            }
        }

        static DateTime Trunc(DateTime d, long unit) { return new DateTime(d.Ticks - d.Ticks % unit); }

        static long DatePart(string part, DateTime d)
        {
            switch (Part(part))
            {
                case "year": return d.Year;
                case "quarter": return (d.Month - 1) / 3 + 1;
                case "month": return d.Month;
                case "dayofyear": return d.DayOfYear;
                case "day": return d.Day;
                // SQL Server counts weeks from the first day set by SET DATEFIRST. This formula
                // always starts weeks on Sunday, as the us_english default does, whatever the
                // session sets.
                case "week": return (d.DayOfYear + (int)new DateTime(d.Year, 1, 1).DayOfWeek - 1) / 7 + 1;
                // SQL Server's weekday number follows SET DATEFIRST. Here Sunday is always 1 and
                // Saturday 7, the us_english default.
                case "weekday": return (int)d.DayOfWeek + 1;
                case "hour": return d.Hour;
                case "minute": return d.Minute;
                case "second": return d.Second;
                default: return d.Millisecond;
            }
        }

        static string DateName(string part, DateTime d)
        {
            switch (Part(part))
            {
                case "month": return CultureInfo.GetCultureInfo("en-US").DateTimeFormat.GetMonthName(d.Month);
                case "weekday": return d.DayOfWeek.ToString();
                default: return DatePart(part, d).ToString(Inv);
            }
        }

        /// <summary>CONVERT/CAST: value to the declared type, with the style codes for dates (101, 103, 112, 120 ...).</summary>
        public static object Convert(Session s, string typeDecl, object v, int style, string srcType, bool tryOnly)
        {
            if (IsNull(v)) return null;
            try
            {
                return ConvertCore(s, typeDecl, v, style, srcType);
            }
            catch (TsqlException) when (tryOnly)
            {
                return null;
            }
        }

        static object ConvertCore(Session s, string typeDecl, object v, int style, string srcType)
        {
            var t = SqlType.Parse(typeDecl) ?? SqlType.NVarChar(4000);
            var src = SqlType.Parse(srcType);
            bool srcIsDate = src != null ? src.IsDate || src.IsTime : LooksLikeStoredDate(v);
            switch (t.Name)
            {
                case "tinyint": case "smallint": case "int": case "bigint":
                {
                    if (v is string str && str.Trim().Length > 0 && !long.TryParse(str.Trim(), NumberStyles.Integer, Inv, out _))
                    {
                        if (srcIsDate) return (long)(Values.ToDateTime(v) - new DateTime(1900, 1, 1)).TotalDays;
                        throw new TsqlException(245, "Conversion failed when converting the " + (src?.Name ?? "varchar") + " value '" + str + "' to data type " + t.Name + ".");
                    }
                    long r = Values.ToInt64(v);
                    if ((t.Name == "int" && (r > int.MaxValue || r < int.MinValue)) || (t.Name == "smallint" && (r > short.MaxValue || r < short.MinValue)) || (t.Name == "tinyint" && (r > 255 || r < 0)))
                        throw new TsqlException(8115, "Arithmetic overflow error converting expression to data type " + t.Name + ".");
                    return r;
                }
                case "bit": return Values.ToBool(v) ? 1L : 0L;
                case "float": case "real": return Values.ToDouble(v);
                case "decimal": case "numeric": case "money": case "smallmoney":
                {
                    // money takes commas between digits, as SQL Server reads it
                    decimal d = Values.ToDecimal(v is string str ? (t.Name.EndsWith("money") ? str.Replace(",", "") : str).Trim().TrimStart('$') : v);
                    int scale = t.Name.EndsWith("money") ? 4 : t.Scale;
                    d = Math.Round(d, scale, MidpointRounding.AwayFromZero);
                    if (t.IsExactNumeric && (t.Name == "decimal" || t.Name == "numeric") && t.Precision - t.Scale <= 28)
                    {
                        decimal limit = 1; for (int i = 0; i < t.Precision - t.Scale; i++) limit *= 10;
                        if (Math.Abs(d) >= limit) throw new TsqlException(8115, "Arithmetic overflow error converting " + (src?.Name ?? "numeric") + " to data type numeric.");
                    }
                    // SQL Server keeps a decimal at its exact scale. This stub returns a whole
                    // value as a long and any other value as a double, so a fraction with more
                    // significant digits than a double holds loses the extra digits.
                    return d == Math.Truncate(d) && Math.Abs(d) < long.MaxValue ? (object)(long)d : (double)d;
                }
                case "datetime": case "smalldatetime": case "datetime2": case "date": case "datetimeoffset": case "time":
                {
                    DateTime d;
                    if (v is string str)
                    {
                        string fmt = s.DateFormat;
                        if (style == 103 || style == 3 || style == 104 || style == 4 || style == 105 || style == 5 || style == 113 || style == 13) fmt = "dmy";
                        else if (style == 101 || style == 1 || style == 110 || style == 10) fmt = "mdy";
                        else if (style == 111 || style == 11 || style == 102 || style == 2) fmt = "ymd";
                        if ((style == 112 || style == 12) && str.Trim().Length == 8 && long.TryParse(str.Trim(), out _))
                            str = str.Trim().Substring(0, 4) + "-" + str.Trim().Substring(4, 2) + "-" + str.Trim().Substring(6, 2);
                        d = Values.ParseDate(str, fmt);
                    }
                    else d = Values.ToDateTime(v);
                    var small = t.Name == "smalldatetime" ? new DateTime(d.Ticks - d.Ticks % TimeSpan.TicksPerMinute).AddMinutes(d.Second >= 30 ? 1 : 0) : d;
                    // datetime starts at 1753-01-01, smalldatetime holds 1900-01-01 to 2079-06-06 23:59: out of them a string,
                    // date or datetime2 is error 242, a number, datetime or smalldatetime an arithmetic overflow
                    if ((t.Name == "datetime" && d.Year < 1753) || (t.Name == "smalldatetime" && (small.Year < 1900 || small > new DateTime(2079, 6, 6, 23, 59, 0))))
                    {
                        string from = src?.Name ?? (v is string ? "varchar" : null);
                        if (from == null || (src != null && src.IsNumeric) || from == "datetime" || from == "smalldatetime")
                            throw new TsqlException(8115, "Arithmetic overflow error converting expression to data type " + t.Name + ".");
                        throw new TsqlException(242, "The conversion of a " + from + " data type to a " + t.Name + " data type resulted in an out-of-range value.");
                    }
                    switch (t.Name)
                    {
                        case "date": return Values.FormatDate(d.Date);
                        case "time": return d.TimeOfDay.ToString("c", Inv);
                        case "smalldatetime": return Values.FormatDate(small);
                        case "datetime": return Values.FormatDate(Values.RoundDateTime(d));
                        default: return Values.FormatDate(d);
                    }
                }
                case "uniqueidentifier": return Values.ToGuid(v).ToString().ToUpperInvariant();
                case "varbinary": case "binary": case "image": return Values.ToBytes(v);
                default:
                {
                    string r;
                    if (srcIsDate && v is string)
                        r = FormatDateStyle(Values.ToDateTime(v), style, src);
                    else if (v is double dbl)
                        r = src != null && (src.Name == "money" || src.Name == "smallmoney") ? Math.Round((decimal)dbl, 2, MidpointRounding.AwayFromZero).ToString("0.00", Inv)
                          : src != null && (src.Name == "decimal" || src.Name == "numeric") ? Math.Round(Values.ToDecimal(dbl), src.Scale, MidpointRounding.AwayFromZero).ToString("F" + src.Scale, Inv)
                          : FormatFloatStyle(dbl);
                    else if (v is long l && src != null && (src.Name == "money" || src.Name == "smallmoney"))
                        r = l.ToString(Inv) + ".00";
                    else if (v is long l2 && src != null && (src.Name == "decimal" || src.Name == "numeric") && src.Scale > 0)
                        r = ((decimal)l2).ToString("F" + src.Scale, Inv);
                    else if (v is byte[] bytes)
                        r = Encoding.GetEncoding(1252).GetString(bytes);
                    else
                        r = Values.ToStringValue(v);
                    if (t.Length > 0 && r.Length > t.Length)
                    {
                        if (v is string || t.Name.StartsWith("n")) r = r.Substring(0, t.Length);
                        else r = "*";
                    }
                    if ((t.Name == "char" || t.Name == "nchar") && t.Length > 0) r = r.PadRight(t.Length);
                    return r;
                }
            }
        }

        static string FormatFloatStyle(double d)
        {
            if (d == Math.Truncate(d) && Math.Abs(d) < 1e6) return ((long)d).ToString(Inv);
            string r = d.ToString("G6", Inv);
            if (r.Contains("E"))
            {
                var parts = r.Split('E');
                int exp = int.Parse(parts[1], Inv);
                r = parts[0] + "e" + (exp < 0 ? "-" : "+") + Math.Abs(exp).ToString("000", Inv);
            }
            return r;
        }

        public static string FormatDateStyle(DateTime d, int style, SqlType src)
        {
            string mon = Months[d.Month - 1];
            string hh12 = (d.Hour % 12 == 0 ? 12 : d.Hour % 12).ToString(Inv), ampm = d.Hour < 12 ? "AM" : "PM";
            switch (style)
            {
                case 1: return d.ToString("MM/dd/yy", Inv);
                case 101: return d.ToString("MM/dd/yyyy", Inv);
                case 2: return d.ToString("yy.MM.dd", Inv);
                case 102: return d.ToString("yyyy.MM.dd", Inv);
                case 3: return d.ToString("dd/MM/yy", Inv);
                case 103: return d.ToString("dd/MM/yyyy", Inv);
                case 4: return d.ToString("dd.MM.yy", Inv);
                case 104: return d.ToString("dd.MM.yyyy", Inv);
                case 5: return d.ToString("dd-MM-yy", Inv);
                case 105: return d.ToString("dd-MM-yyyy", Inv);
                case 6: return d.ToString("dd ", Inv) + mon + d.ToString(" yy", Inv);
                case 106: return d.ToString("dd ", Inv) + mon + d.ToString(" yyyy", Inv);
                case 7: return mon + d.ToString(" dd, yy", Inv);
                case 107: return mon + d.ToString(" dd, yyyy", Inv);
                case 8: case 108: case 24: return d.ToString("HH:mm:ss", Inv);
                case 10: return d.ToString("MM-dd-yy", Inv);
                case 110: return d.ToString("MM-dd-yyyy", Inv);
                case 11: return d.ToString("yy/MM/dd", Inv);
                case 111: return d.ToString("yyyy/MM/dd", Inv);
                case 12: return d.ToString("yyMMdd", Inv);
                case 112: return d.ToString("yyyyMMdd", Inv);
                case 13: case 113: return d.ToString("dd ", Inv) + mon + d.ToString(" yyyy HH:mm:ss:fff", Inv);
                case 14: case 114: return d.ToString("HH:mm:ss:fff", Inv);
                case 20: case 120: return d.ToString("yyyy-MM-dd HH:mm:ss", Inv);
                case 21: case 121: case 25: return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv);
                case 23: return d.ToString("yyyy-MM-dd", Inv);
                case 126: case 127: return d.ToString(d.Millisecond == 0 ? "yyyy-MM-ddTHH:mm:ss" : "yyyy-MM-ddTHH:mm:ss.fff", Inv);
                // Styles 0 and 100 are SQL Server's default 'mon dd yyyy hh:miAM' format, built on
                // the last line below. Any other style not listed above also lands here instead of
                // raising an error, while SQL Server rejects style numbers it does not define for
                // dates.
                default:
                    if (src != null && src.Name == "date") return d.ToString("yyyy-MM-dd", Inv);
                    if (src != null && (src.Name == "datetime2")) return d.ToString("yyyy-MM-dd HH:mm:ss.fffffff", Inv);
                    return mon + " " + d.Day.ToString(Inv).PadLeft(2) + " " + d.Year + " " + hh12.PadLeft(2) + ":" + d.ToString("mm", Inv) + ampm;
            }
        }
    }
}
