using System;
using System.Data.SqlClient;
using System.Text;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoApuracaoIcmsST;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.ListagemNotasDivergentesRegistro1923;
using Jalritor.ERP.Dominio.Repositorio;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The ICMS-ST reports built from their filters on the context over the SQL Server stand-in.
    /// </summary>
    public class Fiscal3Tests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public Fiscal3Tests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }

            using (var db = Abrir())
            {
                foreach (string tabela in new[]
                {
                    "TAB_Clientes (Cod int PRIMARY KEY, Descricao varchar(100) NULL)",
                    "TAB_Produtos (Cod int PRIMARY KEY, Descricao varchar(100) NULL)",
                    "TAB_Notas (Cod int PRIMARY KEY, CodEmpresas int NOT NULL, CodClientes int NOT NULL, NumeroNota bigint NOT NULL, DataEmissao datetime NOT NULL, Situacao varchar(1) NULL, Modelo varchar(2) NULL)",
                    "TAB_NotasItens (Cod int PRIMARY KEY, CodNotas int NOT NULL, CodProdutos int NOT NULL, DescricaoProduto varchar(100) NULL, SituacaoTributaria varchar(3) NULL, QuantidadeLiquida decimal(19,4) NOT NULL, ValorICM money NULL, ValorSubstituicaoTributaria money NULL)",
                    "TAB_NotasItensRessarcimentoICMSST (Cod int PRIMARY KEY, Quantidade decimal(12,4) NULL, CodNotasItensSaida int NOT NULL, CodNotasItensCompra int NOT NULL, CodNotas int NOT NULL)",
                })
                {
                    string nome = tabela.Substring(0, tabela.IndexOf(' '));
                    db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + nome + "') IS NULL CREATE TABLE " + tabela);
                }
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Company <paramref name="empresa"/>: a March purchase of 10 units (ST 50) and a May purchase of 5
        /// units; in April a sale of 4 units (ICMS 6) fully covered by the March purchase, a sale of 6
        /// units covered 3 by March and 3 by May, and a sale with no refund link.
        /// </summary>
        private void Movimento(int empresa, int b)
        {
            using (var db = Abrir())
            {
                db.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT 1 FROM TAB_Clientes WHERE Cod = 1) INSERT INTO TAB_Clientes (Cod, Descricao) VALUES (1, 'Distribuidora'), (2, 'Mercado Bom Preço')");
                db.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT 1 FROM TAB_Produtos WHERE Cod = 7) INSERT INTO TAB_Produtos (Cod, Descricao) VALUES (7, 'REFRIGERANTE 2L')");
                db.Database.ExecuteSqlCommand(string.Format("INSERT INTO TAB_Notas (Cod, CodEmpresas, CodClientes, NumeroNota, DataEmissao, Situacao, Modelo) VALUES " +
                    "({0}+1, {1}, 1, 11, '2024-03-05', 'N', '55'), ({0}+2, {1}, 1, 12, '2024-05-02', 'N', '55'), " +
                    "({0}+3, {1}, 2, 501, '2024-04-10', 'N', '55'), ({0}+4, {1}, 2, 502, '2024-04-12', 'N', '65'), ({0}+5, {1}, 2, 503, '2024-04-15', 'N', '55')", b, empresa));
                db.Database.ExecuteSqlCommand(string.Format("INSERT INTO TAB_NotasItens (Cod, CodNotas, CodProdutos, SituacaoTributaria, QuantidadeLiquida, ValorICM, ValorSubstituicaoTributaria) VALUES " +
                    "({0}+11, {0}+1, 7, '010', 10, 0, 50), ({0}+12, {0}+2, 7, '010', 5, 0, 30), " +
                    "({0}+13, {0}+3, 7, '060', 4, 6, 0), ({0}+14, {0}+4, 7, '060', 6, 0, 0), ({0}+15, {0}+5, 7, '060', 2, 0, 0)", b));
                db.Database.ExecuteSqlCommand(string.Format("INSERT INTO TAB_NotasItensRessarcimentoICMSST (Cod, Quantidade, CodNotasItensSaida, CodNotasItensCompra, CodNotas) VALUES " +
                    "({0}+21, 4, {0}+13, {0}+11, {0}+3), ({0}+22, 3, {0}+14, {0}+11, {0}+4), ({0}+23, 3, {0}+14, {0}+12, {0}+4)", b));
            }
        }

        private static string Linha(string relatorio, string celula)
        {
            var linha = Regex.Match(relatorio, "<tr>(?:(?!</tr>).)*" + Regex.Escape(celula) + "(?:(?!</tr>).)*</tr>", RegexOptions.Singleline);
            return linha.Success ? linha.Value : null;
        }

        /// <summary>The PDF's text line holding the given cell (the viewer prints a row's cells joined by " | ").</summary>
        private static string LinhaPdf(string relatorio, string celula)
        {
            var linha = Regex.Match(relatorio, @"\(([^\n]*\| " + Regex.Escape(celula) + @" \|[^\n]*)\) Tj");
            return linha.Success ? linha.Groups[1].Value : null;
        }

        [Fact]
        public void ListagemNotasDivergentesMarcaAVendaCobertaPorCompraPosteriorAoPeriodo()
        {
            Movimento(1, 1000);

            string relatorio;
            using (var db = Abrir())
            {
                var filtros = new FiltrosListagemNotasDivergentes { CodEmpresas = 1, AnoMes = 202404 };
                relatorio = Encoding.GetEncoding("ISO-8859-1").GetString(new ListagemNotasDivergentes(null, db).GerarBytes(filtros));
            }

            Assert.EndsWith("| Não", LinhaPdf(relatorio, "501"));
            // 3 of its 6 units come from the May purchase, after the April period.
            Assert.EndsWith("| Sim", LinhaPdf(relatorio, "502"));
            Assert.Null(LinhaPdf(relatorio, "503"));
        }

        [Fact]
        public void DemonstrativoApuracaoIcmsSTCreditaOSTDaCompraEDebitaOIcmsDaVenda()
        {
            Movimento(2, 2000);

            string relatorio;
            using (var db = Abrir())
            {
                var filtros = new FiltrosDemonstrativoApuracaoIcmsST { CodEmpresas = 2, Empresa = "2", AnoMes = 202404, ModoImpressao = Jalritor.Util.ModoImpressao.WORD };
                relatorio = Encoding.UTF8.GetString(new DemonstrativoApuracaoIcmsST(null, db).GerarBytes(filtros));
            }

            // Sale 501: 4 units of the purchase's ST 5 per unit (20) less its ICMS 6.
            Assert.Contains(string.Format("<td>{0}</td><td>{1}</td><td>{2}</td>", 20.00m, 6.00m, 14.00m), Linha(relatorio, "<td>501</td>"));
            // Sale 502: 3 units at 5 and 3 units of the May purchase at 6, no ICMS.
            Assert.Contains(string.Format("<td>{0}</td><td>{1}</td><td>{2}</td>", 33.00m, 0.00m, 33.00m), Linha(relatorio, "<td>502</td>"));
            // The product's total.
            Assert.Contains(string.Format("<td>{0}</td><td>{1}</td><td>{2}</td>", 53.00m, 6.00m, 47.00m), Linha(relatorio, "<td>REFRIGERANTE 2L</td>"));
        }
    }
}
