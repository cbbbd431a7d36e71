// Stand-in for SQL Server: the T-SQL data types the stand-in keeps as declared, and what it answers with.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    /// <summary>A T-SQL type as declared: varchar(50), decimal(18,2), money, datetime ...</summary>
    public sealed class SqlType
    {
        public string Name;      // base name, lower case
        public int Length;       // characters (char types) or bytes (binary types); -1 = max
        public int Precision;
        public int Scale;

        public SqlType(string name, int length = 0, int precision = 0, int scale = 0)
        {
            Name = name; Length = length; Precision = precision; Scale = scale;
        }

        public static readonly SqlType Int = new SqlType("int");
        public static readonly SqlType BigInt = new SqlType("bigint");
        public static readonly SqlType Bit = new SqlType("bit");
        public static readonly SqlType Float = new SqlType("float");
        public static readonly SqlType Money = new SqlType("money");
        public static readonly SqlType DateTime = new SqlType("datetime");
        public static readonly SqlType UniqueIdentifier = new SqlType("uniqueidentifier");

        public static SqlType VarChar(int n) { return new SqlType("varchar", n); }
        public static SqlType NVarChar(int n) { return new SqlType("nvarchar", n); }
        public static SqlType Decimal(int p, int s) { return new SqlType("decimal", 0, p, s); }

        static readonly Regex DeclRx = new Regex(@"^\s*\[?([A-Za-z_0-9 ]+?)\]?\s*(?:\(\s*(max|\d+)\s*(?:,\s*(\d+)\s*)?\))?\s*$", RegexOptions.IgnoreCase);

        static readonly Dictionary<string, string> Aliases = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            { "integer", "int" }, { "dec", "decimal" }, { "character", "char" }, { "character varying", "varchar" },
            { "national character varying", "nvarchar" }, { "double precision", "float" }, { "rowversion", "timestamp" },
            { "sysname", "nvarchar" },
        };

        /// <summary>Parses a declaration such as "varchar(50)"; null when it names no known type.</summary>
        public static SqlType Parse(string decl)
        {
            if (string.IsNullOrWhiteSpace(decl)) return null;
            var m = DeclRx.Match(decl);
            if (!m.Success) return null;
            string name = m.Groups[1].Value.Trim().ToLowerInvariant();
            if (Aliases.TryGetValue(name, out var a)) name = a;
            // Names outside Known give null here, where SQL Server accepts them. Examples are
            // hierarchyid, geometry, geography and user-defined types.
            if (!Known.Contains(name)) return null;
            var t = new SqlType(name);
            string p1 = m.Groups[2].Success ? m.Groups[2].Value : null;
            string p2 = m.Groups[3].Success ? m.Groups[3].Value : null;
            switch (name)
            {
                case "varchar": case "char": case "nvarchar": case "nchar": case "varbinary": case "binary":
                    // A missing length is always 1 here (128 for sysname), whereas SQL Server uses
                    // 30 when CAST or CONVERT omit it. No length, precision or scale below is
                    // checked against SQL Server's ranges, such as 1 to 8000 for varchar or 1 to
                    // 38 for decimal.
                    t.Length = p1 == null ? (decl.ToLowerInvariant().Contains("sysname") ? 128 : 1) : p1.Equals("max", StringComparison.OrdinalIgnoreCase) ? -1 : int.Parse(p1);
                    break;
                case "decimal": case "numeric":
                    t.Precision = p1 == null ? 18 : int.Parse(p1);
                    t.Scale = p2 == null ? 0 : int.Parse(p2);
                    break;
                case "float":
                    if (p1 != null && int.Parse(p1) <= 24) t.Name = "real";
                    break;
                case "datetime2": case "time": case "datetimeoffset":
                    t.Scale = p1 == null ? 7 : int.Parse(p1);
                    break;
            }
            return t;
        }

        public static readonly HashSet<string> Known = new HashSet<string>
        {
            "bit", "tinyint", "smallint", "int", "bigint", "decimal", "numeric", "money", "smallmoney", "float", "real",
            "datetime", "smalldatetime", "date", "time", "datetime2", "datetimeoffset",
            "char", "varchar", "text", "nchar", "nvarchar", "ntext", "binary", "varbinary", "image",
            "uniqueidentifier", "timestamp", "sql_variant", "xml",
        };

        public bool IsString { get { return Name == "varchar" || Name == "char" || Name == "nvarchar" || Name == "nchar" || Name == "text" || Name == "ntext" || Name == "xml" || Name == "sql_variant"; } }
        public bool IsUnicode { get { return Name == "nvarchar" || Name == "nchar" || Name == "ntext" || Name == "xml"; } }
        public bool IsInteger { get { return Name == "int" || Name == "bigint" || Name == "smallint" || Name == "tinyint"; } }
        public bool IsExactNumeric { get { return Name == "decimal" || Name == "numeric" || Name == "money" || Name == "smallmoney"; } }
        public bool IsNumeric { get { return IsInteger || IsExactNumeric || Name == "float" || Name == "real" || Name == "bit"; } }
        public bool IsDate { get { return Name == "datetime" || Name == "smalldatetime" || Name == "date" || Name == "datetime2" || Name == "datetimeoffset"; } }
        public bool IsTime { get { return Name == "time"; } }
        public bool IsBinary { get { return Name == "binary" || Name == "varbinary" || Name == "image" || Name == "timestamp"; } }

        /// <summary>Rank used to pick the result type of an expression (higher wins), as SQL Server's precedence.</summary>
        public int Precedence
        {
            get
            {
                switch (Name)
                {
                    case "datetimeoffset": return 30;
                    case "datetime2": return 29;
                    case "datetime": return 28;
                    case "smalldatetime": return 27;
                    case "date": return 26;
                    case "time": return 25;
                    case "float": return 24;
                    case "real": return 23;
                    case "decimal": case "numeric": return 22;
                    case "money": return 21;
                    case "smallmoney": return 20;
                    case "bigint": return 19;
                    case "int": return 18;
                    case "smallint": return 17;
                    case "tinyint": return 16;
                    case "bit": return 15;
                    case "ntext": return 14;
                    case "text": return 13;
                    case "image": return 12;
                    case "uniqueidentifier": return 10;
                    case "nvarchar": return 9;
                    case "nchar": return 8;
                    case "varchar": return 7;
                    case "char": return 6;
                    // SQL Server ranks sql_variant and xml above datetimeoffset, and timestamp
                    // between image and uniqueidentifier. Here those, and any other unlisted type,
                    // fall to 1, below every listed type.
                    default: return 1;
                }
            }
        }

        public override string ToString()
        {
            switch (Name)
            {
                case "varchar": case "char": case "nvarchar": case "nchar": case "varbinary": case "binary":
                    return Name + "(" + (Length < 0 ? "max" : Length.ToString(CultureInfo.InvariantCulture)) + ")";
                case "decimal": case "numeric":
                    return Name + "(" + Precision + "," + Scale + ")";
                case "datetime2": case "time": case "datetimeoffset":
                    return Name + "(" + Scale + ")";
                default:
                    return Name;
            }
        }
    }

    /// <summary>An error raised to the client as an ERROR token; Number is what SqlException.Number reads.</summary>
    public sealed class TsqlException : Exception
    {
        public readonly int Number;
        public readonly byte Class;
        public readonly byte State;
        /// <summary>True when SQL Server would end the whole batch (compile errors), not only the statement.</summary>
        public readonly bool AbortsBatch;

        public TsqlException(int number, string message, byte cls = 16, bool abortsBatch = false, byte state = 1) : base(message)
        {
            Number = number; Class = cls; AbortsBatch = abortsBatch; State = state;
        }
    }

    public sealed class ResultColumn
    {
        public string Name;
        public SqlType Type;
        public ResultColumn(string name, SqlType type) { Name = name; Type = type; }
    }
}
