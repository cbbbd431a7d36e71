using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.Entity;
using System.Data.Entity.Core.Objects;
using System.Globalization;
using System.Linq;
using Evvavex.Cryptography.Md5;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;

namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// Signs a record for the PAF-ECF change control: for each record type (TipoRegistro) whose
    /// evidence attributes (paf.TAB_EvidenciaAtributos) name columns of the table, the record's
    /// values of those columns are hashed into its evidence row (paf.TAB_Evidencia, one per
    /// table, key and record type). A later change made outside the program no longer matches the
    /// hash. A table with no evidence attributes is not signed.
    /// </summary>
    public class IndicarAlteracao
    {
        private readonly DataBaseEntities _db;

        public IndicarAlteracao(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Writes (or refreshes) the evidence of the record codChave of tabela. The values are read
        /// from the context when it tracks the record (a change not saved yet included), else from
        /// the database; a record found in neither is not signed. With persisteEntidade false the
        /// evidence is only tracked and the caller saves.
        /// </summary>
        public void AssinarRegistroPaf(int codChave, string tabela, bool persisteEntidade)
        {
            var atributos = _db.paf_TAB_EvidenciaAtributos
                .Where(x => x.Tabela == tabela)
                .OrderBy(x => x.Cod)
                .ToList();

            if (atributos.Count == 0)
                return;

            string chave = codChave.ToString(CultureInfo.InvariantCulture);
            DateTime agora = DateTime.Now;

            foreach (var tipoRegistro in atributos.GroupBy(x => x.TipoRegistro))
            {
                string schema = string.IsNullOrWhiteSpace(tipoRegistro.First().Schemas) ? "dbo" : tipoRegistro.First().Schemas;
                List<string> colunas = tipoRegistro.Select(x => x.Atributo).ToList();

                List<string> valores = LerValores(schema, tabela, codChave, colunas);
                if (valores == null)
                    continue;

                string hash = Md5Helper.GenerateHash(string.Join("|", valores));

                var evidencia = _db.paf_TAB_Evidencia.Local.FirstOrDefault(x => x.Tabela == tabela && x.CodChave == chave && x.TipoRegistro == tipoRegistro.Key)
                    ?? _db.paf_TAB_Evidencia.FirstOrDefault(x => x.Tabela == tabela && x.CodChave == chave && x.TipoRegistro == tipoRegistro.Key);

                if (evidencia == null)
                {
                    evidencia = new paf_TAB_Evidencia()
                    {
                        Tabela = tabela,
                        CodChave = chave,
                        TipoRegistro = tipoRegistro.Key,
                        DataCriacao = agora
                    };
                    _db.paf_TAB_Evidencia.Add(evidencia);
                }
                else if (_db.Entry(evidencia).State == EntityState.Unchanged)
                    _db.Entry(evidencia).State = EntityState.Modified;

                evidencia.Hash = hash;
                evidencia.DataAlteracao = agora;
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// The hash the record codChave of tabela would be signed with now for tipoRegistro (the
        /// same columns and text as AssinarRegistroPaf), or null when the table has no evidence
        /// attributes for that record type or the record is neither tracked nor stored.
        /// </summary>
        internal string RetornaHashAtual(int codChave, string tabela, string tipoRegistro)
        {
            var atributos = _db.paf_TAB_EvidenciaAtributos
                .Where(x => x.Tabela == tabela && x.TipoRegistro == tipoRegistro)
                .OrderBy(x => x.Cod)
                .ToList();

            if (atributos.Count == 0)
                return null;

            string schema = string.IsNullOrWhiteSpace(atributos.First().Schemas) ? "dbo" : atributos.First().Schemas;
            List<string> valores = LerValores(schema, tabela, codChave, atributos.Select(x => x.Atributo).ToList());
            return valores == null ? null : Md5Helper.GenerateHash(string.Join("|", valores));
        }

        /// <summary>
        /// The record's values of the columns, as invariant text (null as empty), or null when the
        /// record is neither tracked nor stored.
        /// </summary>
        private List<string> LerValores(string schema, string tabela, int codChave, List<string> colunas)
        {
            // Entities are named after their table, with the schema in front outside dbo
            // (paf_TAB_Evidencia is paf.TAB_Evidencia).
            string nomeEntidade = schema.Equals("dbo", StringComparison.OrdinalIgnoreCase) ? tabela : schema + "_" + tabela;

            var entrada = _db.ChangeTracker.Entries()
                .Where(x => x.State != EntityState.Deleted && ObjectContext.GetObjectType(x.Entity.GetType()).Name == nomeEntidade)
                .FirstOrDefault(x => x.CurrentValues.PropertyNames.Contains("Cod") && Equals(x.CurrentValues["Cod"], codChave));

            if (entrada != null)
                return colunas.Select(x => Texto(entrada.CurrentValues[x])).ToList();

            DbConnection conexao = _db.Database.Connection;
            bool abriuConexao = conexao.State != ConnectionState.Open;
            if (abriuConexao)
                conexao.Open();

            try
            {
                using (DbCommand comando = conexao.CreateCommand())
                {
                    // The names come from the evidence attributes, never from input; the key is a
                    // parameter.
                    comando.CommandText = "SELECT " + string.Join(", ", colunas.Select(Nome)) + " FROM " + Nome(schema) + "." + Nome(tabela) + " WHERE Cod = @cod";
                    comando.Transaction = _db.Database.CurrentTransaction?.UnderlyingTransaction;

                    DbParameter parametro = comando.CreateParameter();
                    parametro.ParameterName = "@cod";
                    parametro.Value = codChave;
                    comando.Parameters.Add(parametro);

                    using (DbDataReader leitor = comando.ExecuteReader())
                    {
                        if (!leitor.Read())
                            return null;

                        var valores = new List<string>();
                        for (int i = 0; i < colunas.Count; i++)
                            valores.Add(Texto(leitor.IsDBNull(i) ? null : leitor.GetValue(i)));
                        return valores;
                    }
                }
            }
            finally
            {
                if (abriuConexao)
                    conexao.Close();
            }
        }

        private static string Nome(string nome)
        {
            return "[" + nome.Replace("]", "]]") + "]";
        }

        private static string Texto(object valor)
        {
            if (valor == null || valor is DBNull)
                return string.Empty;
            if (valor is DateTime data)
                return data.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
            if (valor is bool logico)
                return logico ? "1" : "0";
            // The same value read from the context or from the database gives the same text: a
            // decimal without its trailing zeros, an enum as its number.
            if (valor is decimal numero)
                return numero.ToString("G29", CultureInfo.InvariantCulture);
            if (valor is Enum)
                return Convert.ToInt64(valor, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture);
            return Convert.ToString(valor, CultureInfo.InvariantCulture);
        }
    }
}
