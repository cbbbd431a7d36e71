/*
 * Checks the SQL text that ExportaRegrasICMS builds from its filter. The context is opened with no
 * server because only the query string is built. One test sets every narrowing filter and looks
 * for each AND clause and the closing ORDER BY. The other sets the values the code treats as "all"
 * and checks that no clause follows WHERE 1=1.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Entidades;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The ICMS rules export, built from its filter: each filter chosen narrows the query, the
    /// "all" choices add nothing.
    /// </summary>
    public class ExportaRegrasICMSTests
    {
        [Fact]
        public void FiltroEscolhidoEntraNaConsulta()
        {
            var filtros = new FiltrosExportaRegrasICMS
            {
                CFOP = "5'102",
                CodInscricaoEstadual = 1,
                CodProdutos = 42,
                UF = new List<string> { "I", "R1" },
                CodEmpresas = new List<int> { 3, 7 }
            };

            string sql = new ExportaRegrasICMS(ContextoSemServidor.Abrir()).SQLExportaRegrasICMS(filtros);

            // The single quote in the CFOP is doubled inside the SQL literal, so 5'102 stays one
            // string value: '5''102'.
            Assert.Contains("AND rc.CFOP = '5''102'", sql);
            Assert.Contains("AND rc.InscricaoEstadual = 1", sql);
            Assert.Contains("AND rc.CodProdutos = 42", sql);
            Assert.Contains("AND rc.Regiao IN ('I','R1')", sql);
            Assert.Contains("AND remp.CodEmpresas IN (3,7)", sql);
            Assert.EndsWith("ORDER BY rc.Cod", sql.TrimEnd());
        }

        [Fact]
        public void EscolhasDeTodosNaoFiltram()
        {
            // CFOP "0", TipoPessoa and Regime "-1", TipoAtividade "0" and CodInscricaoEstadual 2
            // each mean "all", so none of them may add a clause.
            var filtros = new FiltrosExportaRegrasICMS { CFOP = "0", CodInscricaoEstadual = 2, TipoPessoa = "-1", Regime = "-1", TipoAtividade = "0" };

            string sql = new ExportaRegrasICMS(ContextoSemServidor.Abrir()).SQLExportaRegrasICMS(filtros);

            // Only the text from WHERE 1=1 onward is searched, so any AND inside the joins before
            // it cannot fail the test.
            string filtro = sql.Substring(sql.IndexOf("WHERE 1=1"));
            Assert.DoesNotContain(" AND ", filtro);
        }
    }
}
