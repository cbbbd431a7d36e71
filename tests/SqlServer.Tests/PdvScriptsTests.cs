// Runs 001's PDV create script and its ordered update scripts (read from the VB source, as
// RealizaAtualizacao.CriarDataBasePDV sends them) through the SQL Server stand-in.
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using Xunit;

namespace SqlServer.Tests
{
    /// <summary>
    /// xUnit builds one SqlServerStub for this class, hands it to each test through the constructor
    /// and disposes it after the class's tests have run.
    /// </summary>
    public sealed class PdvScriptsTests : IClassFixture<SqlServerStub>
    {
        readonly SqlServerStub stub;

        public PdvScriptsTests(SqlServerStub stub) { this.stub = stub; }

        /// <summary>
        /// Walks up from the test's base directory, checking each level for
        /// 001_AtualizacaoDataBase/src/Scripts_PDV, so the scripts are found from any output folder
        /// below the repository root; past the filesystem root it throws
        /// DirectoryNotFoundException.
        /// </summary>
        internal static string ScriptsFolder()
        {
            var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (dir != null)
            {
                string p = Path.Combine(dir.FullName, "001_AtualizacaoDataBase", "src", "Scripts_PDV");
                if (Directory.Exists(p)) return p;
                dir = dir.Parent;
            }
            throw new DirectoryNotFoundException("001_AtualizacaoDataBase/src/Scripts_PDV");
        }

        /// <summary>The VB file's statements with comments dropped and continued lines joined.</summary>
        internal static IEnumerable<string> LogicalLines(string file)
        {
            // Joins physical lines into statements. A line ending in " _" loses the underscore and
            // gains a space; a line ending in "&" keeps the operator. Either way the text is
            // buffered, and the next line that ends neither way completes it. For example,
            // `Sql.AppendLine("a" & _` followed by `"b")` yields `Sql.AppendLine("a" &  "b")`. A
            // blank line yields an empty string.
            var buf = new StringBuilder();
            foreach (var raw in File.ReadAllLines(file))
            {
                var sb = new StringBuilder();
                bool inString = false;
                foreach (char ch in raw)
                {
                    // Each double quote flips the in-string flag, so a doubled "" escape flips it
                    // twice and leaves it unchanged; an apostrophe cuts the line only outside a
                    // string.
                    if (ch == '"') inString = !inString;
                    if (ch == '\'' && !inString) break;
                    sb.Append(ch);
                }
                string s = sb.ToString().TrimEnd();
                if (s.EndsWith(" _")) { buf.Append(s, 0, s.Length - 2).Append(' '); continue; }
                if (s.EndsWith("&")) { buf.Append(s).Append(' '); continue; }
                buf.Append(s);
                yield return buf.ToString().Trim();
                buf.Clear();
            }
        }

        /// <summary>
        /// Matches either a VB string literal, with "" escapes, or the bare identifier QuaryNew;
        /// the &amp; operators, spaces and anything else between them are skipped.
        /// </summary>
        static readonly Regex Token = new Regex("\"(?:[^\"]|\"\")*\"|QuaryNew");

        /// <summary>
        /// Concatenates the tokens in order: literals lose their outer quotes and turn "" into ",
        /// and QuaryNew becomes the value passed in. With quaryNew "x", `"a""b" &amp; QuaryNew`
        /// gives `a"bx`. Any other identifier or call adds nothing.
        /// </summary>
        internal static string Evaluate(string expr, string quaryNew)
        {
            var sb = new StringBuilder();
            foreach (Match m in Token.Matches(expr))
                sb.Append(m.Value == "QuaryNew" ? quaryNew : m.Value.Substring(1, m.Value.Length - 2).Replace("\"\"", "\""));
            return sb.ToString();
        }

        /// <summary>
        /// Each `Sql.AppendLine(...)` statement in SQLsNewDataBase.vb adds one CRLF-ended line to a
        /// single batch, evaluated with QuaryNew empty; statements of any other shape are ignored.
        /// </summary>
        static string CreateScript(string folder)
        {
            var sb = new StringBuilder();
            foreach (var l in LogicalLines(Path.Combine(folder, "SQLsNewDataBase.vb")))
            {
                var m = Regex.Match(l, @"^Sql\.AppendLine\((.*)\)$");
                if (m.Success) sb.Append(Evaluate(m.Groups[1].Value, "")).Append("\r\n");
            }
            return sb.ToString();
        }

        /// <summary>
        /// Replays SQLsTabelas.vb in file order. Assignments to QuaryNew keep a running value, and
        /// each `ListaQuery.Add(...)` adds its argument evaluated against that value at that point.
        /// </summary>
        static List<string> UpdateScripts(string folder)
        {
            var list = new List<string>();
            string quaryNew = "";
            foreach (var l in LogicalLines(Path.Combine(folder, "SQLsTabelas.vb")))
            {
                // Group 1 is "=", "&=" or "+="; only a plain "=" replaces the running value, and
                // the other two append to it.
                var m = Regex.Match(l, @"^QuaryNew\s*([&+]?=)\s*(.*)$");
                if (m.Success)
                {
                    string v = Evaluate(m.Groups[2].Value, quaryNew);
                    quaryNew = m.Groups[1].Value == "=" ? v : quaryNew + v;
                    continue;
                }
                m = Regex.Match(l, @"^ListaQuery\.Add\((.*)\)$");
                if (m.Success) list.Add(Evaluate(m.Groups[1].Value, quaryNew));
            }
            return list;
        }

        /// <summary>
        /// Opens a new connection for each batch; CommandTimeout is in seconds, so long scripts are
        /// not cut off.
        /// </summary>
        static void Exec(string cs, string sql)
        {
            using (var c = new SqlConnection(cs))
            {
                c.Open();
                using (var cmd = new SqlCommand(sql, c) { CommandTimeout = 9999 }) cmd.ExecuteNonQuery();
            }
        }

        [Fact]
        public void CreateAndUpdateScriptsBuildThePdvDatabase()
        {
            string folder = ScriptsFolder();
            var scripts = UpdateScripts(folder);
            // A parse that stopped matching the VB statements would give a short list, so a
            // minimum count keeps the test from passing on almost no scripts.
            Assert.True(scripts.Count >= 400);
            Exec(stub.ConnectionString(), "CREATE DATABASE [PDVScripts] COLLATE Latin1_General_CI_AS");
            Exec(stub.ConnectionString(), "ALTER DATABASE [PDVScripts] SET AUTO_CLOSE OFF");
            string cs = stub.ConnectionString("PDVScripts");
            Exec(cs, CreateScript(folder));
            // Seeds the counter row at 0. After script i (counted from 0), the loop sets it to i +
            // 1.
            Exec(cs, "Insert Into TAB_ConfiguradorGeral (Cod, CodigoAtualizacaoDB) values (1,0)");
            for (int i = 0; i < scripts.Count; i++)
            {
                // Adds the 1-based script number and the script's full SQL to the failure message.
                try { Exec(cs, scripts[i]); }
                catch (SqlException e) { throw new Exception("script " + (i + 1) + ": " + e.Message + "\n" + scripts[i], e); }
                Exec(cs, "Update TAB_ConfiguradorGeral Set CodigoAtualizacaoDB = " + (i + 1));
            }
            using (var c = new SqlConnection(cs))
            {
                c.Open();
                using (var cmd = new SqlCommand("select CodigoAtualizacaoDB from TAB_ConfiguradorGeral where Cod = @Chave", c))
                {
                    // The key goes in as the string "1" against the int Cod column; the counter
                    // must equal the number of scripts run.
                    cmd.Parameters.AddWithValue("@Chave", "1");
                    Assert.Equal(scripts.Count, (int)cmd.ExecuteScalar());
                }
                // renamed by sp_rename, keeping its declared type
                using (var cmd = new SqlCommand("Set dateformat dmy; Select Integrado from TAB_PreVenda where 1=0", c))
                using (var r = cmd.ExecuteReader())
                    Assert.Equal("int", r.GetDataTypeName(0));
            }
        }
    }
}
