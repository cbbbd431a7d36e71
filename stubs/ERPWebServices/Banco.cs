// Stand-in for the ERP server's database access: reads and writes the ERP database named "ERP" in Web.config
// (the SQL Server stand-in on this machine) for the services' operations.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using System.Linq;

namespace ERPWebServices
{
    public static class Banco
    {
        private static SqlConnection Conexao()
        {
            var cn = new SqlConnection(ConfigurationManager.ConnectionStrings["ERP"].ConnectionString);
            cn.Open();
            return cn;
        }

        private static SqlCommand Comando(SqlConnection cn, string sql, IEnumerable<KeyValuePair<string, object>> parametros)
        {
            var cmd = new SqlCommand(sql, cn);
            foreach (var p in parametros ?? Enumerable.Empty<KeyValuePair<string, object>>())
                cmd.Parameters.AddWithValue("@" + p.Key, p.Value ?? DBNull.Value);
            return cmd;
        }

        /// <summary>The rows of a query, its parameters by name.</summary>
        public static DataTable Tabela(string sql, IEnumerable<KeyValuePair<string, object>> parametros = null)
        {
            using (var cn = Conexao())
            {
                var dt = new DataTable("Tabela");
                new SqlDataAdapter(Comando(cn, sql, parametros)).Fill(dt);
                return dt;
            }
        }

        public static object Valor(string sql, IEnumerable<KeyValuePair<string, object>> parametros = null)
        {
            using (var cn = Conexao())
                return Comando(cn, sql, parametros).ExecuteScalar();
        }

        /// <summary>The first value of a query as a number; 0 when there is none.</summary>
        public static decimal Decimal(string sql, IEnumerable<KeyValuePair<string, object>> parametros = null)
        {
            var valor = Valor(sql, parametros);
            return valor == null || valor is DBNull ? 0 : Convert.ToDecimal(valor);
        }

        public static int Executa(string sql, IEnumerable<KeyValuePair<string, object>> parametros = null)
        {
            using (var cn = Conexao())
                return Comando(cn, sql, parametros).ExecuteNonQuery();
        }

        /// <summary>The column names of a table.</summary>
        public static List<string> Colunas(string tabela)
        {
            return Tabela("SELECT * FROM " + tabela + " WHERE 1 = 0").Columns.Cast<DataColumn>().Select(c => c.ColumnName).ToList();
        }

        /// <summary>
        /// The rows of a table whose columns match the filters given (a filter naming a column the table lacks is
        /// left out); DataUltima keeps the rows changed since that date (DataUltimaAlteracao, else DataAlteracao).
        /// </summary>
        public static DataSet Carrega(string tabela, params (string Coluna, object Valor)[] filtros)
        {
            var colunas = Colunas(tabela);
            var onde = new List<string>();
            var valores = new List<object>();
            foreach (var (coluna, valor) in filtros)
            {
                var nome = coluna == "DataUltima" ? colunas.FirstOrDefault(c => c.Equals("DataUltimaAlteracao", StringComparison.OrdinalIgnoreCase) || c.Equals("DataAlteracao", StringComparison.OrdinalIgnoreCase))
                                                 : colunas.FirstOrDefault(c => c.Equals(coluna, StringComparison.OrdinalIgnoreCase));
                if (nome == null) continue;
                onde.Add(coluna == "DataUltima" ? "(" + nome + " >= @p" + valores.Count + " OR " + nome + " IS NULL)" : nome + " = @p" + valores.Count);
                valores.Add(valor);
            }
            var sql = "SELECT * FROM " + tabela + (onde.Count > 0 ? " WHERE " + string.Join(" AND ", onde) : "");
            var ds = new DataSet();
            ds.Tables.Add(Tabela(sql, valores.Select((v, i) => new KeyValuePair<string, object>("p" + i, v))));
            ds.Tables[0].TableName = tabela;
            return ds;
        }

        /// <summary>
        /// Writes one row into a table, with the values whose names are columns of it, and answers its new Cod: given
        /// by the database where Cod is an identity, else the next after the greatest.
        /// </summary>
        public static int Insere(string tabela, IDictionary<string, object> valores)
        {
            var colunas = Colunas(tabela);
            var campos = valores.Where(v => !v.Key.Equals("Cod", StringComparison.OrdinalIgnoreCase) && colunas.Contains(v.Key, StringComparer.OrdinalIgnoreCase)).ToList();
            var identidade = Convert.ToInt32(Valor("SELECT count(*) FROM sys.identity_columns WHERE object_id = OBJECT_ID(@Tabela) AND name = 'Cod'",
                                                   new[] { new KeyValuePair<string, object>("Tabela", tabela) })) > 0;
            if (!identidade && colunas.Contains("Cod", StringComparer.OrdinalIgnoreCase))
            {
                var cod = Convert.ToInt32(Valor("SELECT isnull(max(Cod), 0) + 1 FROM " + tabela));
                campos.Insert(0, new KeyValuePair<string, object>("Cod", cod));
            }
            var sql = "INSERT INTO " + tabela + " (" + string.Join(", ", campos.Select(c => c.Key)) + ") VALUES (" + string.Join(", ", campos.Select((c, i) => "@v" + i)) + ")" +
                      (identidade ? "; SELECT CAST(SCOPE_IDENTITY() AS int)" : "");
            var novo = Valor(sql, campos.Select((c, i) => new KeyValuePair<string, object>("v" + i, c.Value)));
            return identidade ? Convert.ToInt32(novo) : campos.Count > 0 && campos[0].Key == "Cod" ? (int)campos[0].Value : 0;
        }

        /// <summary>Sets the values whose names are columns of the table on its row Cod.</summary>
        public static void Atualiza(string tabela, int cod, IDictionary<string, object> valores)
        {
            var colunas = Colunas(tabela);
            var campos = valores.Where(v => !v.Key.Equals("Cod", StringComparison.OrdinalIgnoreCase) && colunas.Contains(v.Key, StringComparer.OrdinalIgnoreCase)).ToList();
            Executa("UPDATE " + tabela + " SET " + string.Join(", ", campos.Select((c, i) => c.Key + " = @v" + i)) + " WHERE Cod = @Cod",
                    campos.Select((c, i) => new KeyValuePair<string, object>("v" + i, c.Value)).Concat(new[] { new KeyValuePair<string, object>("Cod", cod) }));
        }

        /// <summary>The culture the programs send dates in as text (dd/MM/yyyy).</summary>
        public static readonly System.Globalization.CultureInfo Brasil = new System.Globalization.CultureInfo("pt-BR");

        /// <summary>
        /// A number the caller sent as text, with a decimal point or the Brazilian comma (and dots between
        /// thousands); 0 when empty.
        /// </summary>
        public static decimal Numero(string texto)
        {
            texto = (texto ?? "").Trim();
            if (texto.Contains(",")) texto = texto.Replace(".", "").Replace(",", ".");
            return decimal.TryParse(texto, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, out var v) ? v : 0;
        }

        /// <summary>The values of a row, by column name.</summary>
        public static Dictionary<string, object> Valores(DataRow linha)
        {
            return linha.Table.Columns.Cast<DataColumn>().ToDictionary(c => c.ColumnName, c => linha[c], StringComparer.OrdinalIgnoreCase);
        }

        /// <summary>The rows of the first table of a DataSet the caller sent (none when it sent none).</summary>
        public static IEnumerable<DataRow> Linhas(DataSet ds)
        {
            return ds == null || ds.Tables.Count == 0 ? Enumerable.Empty<DataRow>() : ds.Tables[0].Rows.Cast<DataRow>();
        }
    }
}
