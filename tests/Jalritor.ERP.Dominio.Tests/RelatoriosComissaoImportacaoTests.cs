/*
 * Tests two reports end to end. The constructor ensures the ERP database exists and builds each
 * table the reports read from the model's own schema script. Each test seeds notes, contracts or
 * import processes, sets a session user, renders the report in WORD mode and decodes the bytes as
 * UTF-8 text to match table cells. The first checks a broker's commission for a sales contract and
 * a CPR contract. The second checks one stock-analysis row for a product found through its
 * similarity group.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Text;
using System.Text.RegularExpressions;
using System.Linq;
using Jalritor.ERP.Dominio.Relatorios.Comex.EstoqueImportacao;
using Jalritor.ERP.Dominio.Relatorios.Graos.ContratosComissaoCorretora;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The broker's commission and the import processes' stock analysis reports, built from their
    /// filters on the context over the SQL Server stand-in.
    /// </summary>
    public class RelatoriosComissaoImportacaoTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public RelatoriosComissaoImportacaoTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
                CriarTabelas(db, "TAB_Produtos", "TAB_Clientes", "TAB_NaturezaOperacao", "TAB_Notas", "TAB_NotasItens", "TAB_ContratosGraos",
                    "TAB_ContratosGraosCPR", "TAB_ContratosGraosCPRBaixas", "TAB_UsuariosEmpresas", "TAB_UsuariosGruposUsuarios",
                    "TAB_ConfiguradorGeral", "TAB_ProdutosEstoque", "TAB_ProdutosMarcas", "TAB_ComexProcessos", "TAB_ComexProcessosProdutos", "TAB_ComexProcessosStatus");
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Creates the tables as the model describes them (the model's own CREATE TABLE script),
        /// leaving out the keys between tables.
        /// </summary>
        private static void CriarTabelas(DataBaseEntities db, params string[] tabelas)
        {
            // CreateDatabaseScript gives the DDL EF builds for the whole model. It is only
            // searched here and never run as a whole, so just the listed tables are created.
            string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
            foreach (string tabela in tabelas)
            {
                // The lazy [\s\S]*? stops at the first ");" after the table name, so only that
                // table's CREATE TABLE statement is taken. The name is inserted as is, and the
                // IgnoreCase option tolerates the script's casing.
                var criar = Regex.Match(script, @"create table \[dbo\]\.\[" + tabela + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                // The table name is the failure message, so a table missing from the model is
                // named in the test output.
                Assert.True(criar.Success, tabela);
                // The trailing semicolon is trimmed before the OBJECT_ID guard is prefixed, so a
                // table that already exists keeps its rows.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
            }
        }

        [Fact]
        public void ComissaoDaCorretoraContaEntregasMenosDevolucoesSemOFaturamentoFuturo()
        {
            int codCorretora;
            using (var db = Abrir())
            {
                var produto = new TAB_Produtos { Descricao = "MILHO EM GRAOS", PesoSaco = 60m };
                var comprador = new TAB_Clientes { Descricao = "CEREALISTA NORTE" };
                var corretora = new TAB_Clientes { Descricao = "CORRETORA PLANALTO" };
                // Three natures are flagged as future-delivery remittance, sale return and
                // future-delivery sale. The expected figures treat them as delivery, deduction and
                // ignored billing.
                var remessa = new TAB_NaturezaOperacao { Descricao = "REMESSA VENDA ENTREGA FUTURA", RemessaEntregaFutura = true };
                var devolucao = new TAB_NaturezaOperacao { Descricao = "DEVOLUCAO DE VENDA", DevolucaoNotaOrigem = true };
                var faturamento = new TAB_NaturezaOperacao { Descricao = "VENDA ENTREGA FUTURA", VendaEntregaFutura = true };
                db.Set<TAB_Produtos>().Add(produto);
                db.Set<TAB_Clientes>().Add(comprador);
                db.Set<TAB_Clientes>().Add(corretora);
                db.Set<TAB_NaturezaOperacao>().AddRange(new[] { remessa, devolucao, faturamento });
                // User 1 is given company 1, matching the session user set on the context before
                // the report runs.
                db.Set<TAB_UsuariosEmpresas>().Add(new TAB_UsuariosEmpresas { CodUsuarios = 1, CodEmpresas = 1 });
                db.SaveChanges();
                codCorretora = corretora.Cod;

                // Commission by value (type 0), 2% of the value without ICMS.
                var contrato = new TAB_ContratosGraos { CodEmpresas = 1, CodClientes = comprador.Cod, CodClientesCorretora = corretora.Cod, CodProdutos = produto.Cod, Numero = "CV-501",
                    Data = new DateTime(2026, 3, 2), Quantidade = 60000m, ValorUnitario = 10m, TipoComissaoCorretora = 0, ComissaoCorretora = 2m };
                db.Set<TAB_ContratosGraos>().Add(contrato);
                db.SaveChanges();

                // Adds one note of the given nature and situation, all dated 10 March 2026, with
                // one item tied to the contract. The note is saved first so its Cod exists for the
                // item.
                void Nota(TAB_NaturezaOperacao natureza, long numero, string situacao, decimal quantidade, decimal valor, decimal icms)
                {
                    var nota = new TAB_Notas { CodEmpresas = 1, CodClientes = comprador.Cod, CodNaturezaOperacao = natureza.Cod, NumeroNota = numero, DataEmissao = new DateTime(2026, 3, 10), Situacao = situacao };
                    db.Set<TAB_Notas>().Add(nota);
                    db.SaveChanges();
                    db.Set<TAB_NotasItens>().Add(new TAB_NotasItens { CodNotas = nota.Cod, CodProdutos = produto.Cod, CodContratosGraos = contrato.Cod, QuantidadeLiquida = quantidade, ValorTotal = valor, ValorICM = icms });
                    db.SaveChanges();
                }

                Nota(remessa, 7001, "N", 60000m, 10000m, 1200m);
                Nota(devolucao, 7002, "N", 6000m, 1000m, 120m);
                Nota(faturamento, 7003, "N", 60000m, 10000m, 1200m);
                // Note 7004 is a second remittance of 30,000, but in situation "C"; the expected
                // cells leave it out.
                Nota(remessa, 7004, "C", 30000m, 5000m, 600m);

                // A purchase/CPR contract by quantity (1.5 a sack) written off by a billing
                // authorisation.
                var cpr = new TAB_ContratosGraosCPR { CodEmpresas = 1, CodClientes = comprador.Cod, CodClientesCorretora = corretora.Cod, CodProdutos = produto.Cod, Data = new DateTime(2026, 3, 3),
                    Quantidade = 30000, ValorSaca = 100m, TipoComissaoCorretora = 1, ComissaoCorretora = 1.5m };
                db.Set<TAB_ContratosGraosCPR>().Add(cpr);
                db.SaveChanges();
                // The 6,000 written off against the 30,000 CPR is what the report counts for that
                // contract; no note is tied to the CPR.
                db.Set<TAB_ContratosGraosCPRBaixas>().Add(new TAB_ContratosGraosCPRBaixas { CodContratosGraosCPR = cpr.Cod, CodAutorizacaoFaturamentoNew = 1, Quantidade = 6000, DataCriacao = new DateTime(2026, 3, 12) });
                db.SaveChanges();
            }

            string relatorio;
            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                var filtros = new FiltrosContratosComissaoCorretora { CodEmpresas = new List<int>(), Empresas = new List<string>(), CodClientesCorretora = codCorretora, ClienteCorretora = "CORRETORA PLANALTO",
                    TipoContrato = "T", TipoAnalise = TipoAnalise.Corretora, ModoImpressao = Jalritor.Util.ModoImpressao.WORD };
                // GerarBytes returns the rendered document. Decoding it as UTF-8 gives text whose
                // table cells the regexes match.
                relatorio = Encoding.UTF8.GetString(new ContratosComissaoCorretora(null, db).GerarBytes(filtros));
            }

            Assert.Contains("CV-501", relatorio);
            Assert.Contains("CORRETORA PLANALTO", relatorio);
            // 60,000 kg delivered less 6,000 returned; the future-delivery billing and the cancelled
            // note count nothing. Value 8,800 - 880 without ICMS, commission 176 - 17.60.
            // (the scale of the values is the query's: trailing zeros vary)
            Assert.Matches(@"<td>60000</td><td>54000</td><td>6000</td><td>7920[,.]0+</td><td>158[,.]40*</td>", relatorio);
            // 6,000 kg of the CPR: 100 sacks at 100, commission 100 sacks x 1.5.
            Assert.Matches(@"<td>30000</td><td>6000</td><td>24000</td><td>10000[,.]0+</td><td>150[,.]0+</td>", relatorio);
        }
    
        [Fact]
        public void AnaliseEstoqueImportacaoSomaOsProcessosDoStatusComComprasVendasEEstoque()
        {
            int codProduto;
            using (var db = Abrir())
            {
                // The general configuration is a shared row. One is added only when none exists,
                // carrying the available-stock formula "+L1".
                if (!db.Set<TAB_ConfiguradorGeral>().Any())
                    db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral { FormulaEstoqueDisponivel = "+L1" });
                var marca = new TAB_ProdutosMarcas { Descricao = "AGROIMPORT" };
                var status = new TAB_ComexProcessosStatus { Descricao = "EMBARCADO" };
                var compra = new TAB_NaturezaOperacao { Descricao = "COMPRA IMPORTACAO", CompraMercadorias = true };
                var venda = new TAB_NaturezaOperacao { Descricao = "VENDA", VendaMercadorias = true };
                db.Set<TAB_ProdutosMarcas>().Add(marca);
                db.Set<TAB_ComexProcessosStatus>().Add(status);
                db.Set<TAB_NaturezaOperacao>().AddRange(new[] { compra, venda });
                db.SaveChanges();
                // The filter's GrupoSimilaridade "FOSFAT" is expected to find "FOSFATADOS" as a
                // partial match.
                var produto = new TAB_Produtos { Descricao = "FERTILIZANTE MAP", GrupoSimilaridade = "FOSFATADOS", CodProdutosMarcas = marca.Cod };
                db.Set<TAB_Produtos>().Add(produto);
                db.SaveChanges();
                codProduto = produto.Cod;
                // Stock 700 is for company 1 and stock type 1, which match the filter's
                // CodEmpresas and TipoEstoque.
                db.Set<TAB_ProdutosEstoque>().Add(new TAB_ProdutosEstoque { CodEmpresas = 1, CodClientes = 0, CodProdutos = produto.Cod, TipoEstoque = 1, Lote = "", NumeroSerie = "", LocalEstoque = "", EstoqueAtual = 700m });

                // Two processes in the same status carry 400 and 250 of the product.
                foreach (decimal quantidade in new[] { 400m, 250m })
                {
                    // Each process is saved to get its Cod before its product row is added.
                    var processo = new TAB_ComexProcessos { CodEmpresas = 1, CodComexProcessosStatus = status.Cod };
                    db.Set<TAB_ComexProcessos>().Add(processo);
                    db.SaveChanges();
                    db.Set<TAB_ComexProcessosProdutos>().Add(new TAB_ComexProcessosProdutos { CodComexProcessos = processo.Cod, CodProdutos = produto.Cod, Quantidade = quantidade });
                }
                db.SaveChanges();

                // One purchase note of 900 and one sale of 200 are dated 10 April 2026, inside the
                // filter's April range. NumeroNota is 8000 plus the nature's Cod so the two
                // numbers differ.
                foreach (var item in new[] { (compra, 900m), (venda, 200m) })
                {
                    var nota = new TAB_Notas { CodEmpresas = 1, CodClientes = 1, CodNaturezaOperacao = item.Item1.Cod, NumeroNota = 8000 + item.Item1.Cod, DataEmissao = new DateTime(2026, 4, 10), Situacao = "N" };
                    db.Set<TAB_Notas>().Add(nota);
                    db.SaveChanges();
                    db.Set<TAB_NotasItens>().Add(new TAB_NotasItens { CodNotas = nota.Cod, CodProdutos = produto.Cod, QuantidadeLiquida = item.Item2 });
                }
                db.SaveChanges();
            }

            string relatorio;
            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                var filtros = new FiltrosEstoqueImportacao
                {
                    CodEmpresas = new List<int> { 1 }, Empresas = new List<string> { "MATRIZ" }, TipoEstoque = new List<int> { 1 }, TipoEstoqueDescricao = new List<string> { "PROPRIO" },
                    CodProdutosGrupos = new List<int>(), ProdutosGrupos = new List<string>(), CodProdutosMarca = new List<int>(), ProdutosMarca = new List<string>(),
                    CodProcessosStatus = new List<int>(), ProcessosStatus = new List<string>(), GrupoSimilaridade = "FOSFAT",
                    DataInicial = new DateTime(2026, 4, 1), DataFinal = new DateTime(2026, 4, 30), TipoAnalise = "1", ModoImpressao = Jalritor.Util.ModoImpressao.WORD
                };
                relatorio = Encoding.UTF8.GetString(new AnaliseEstoqueImportacao(null, db).GerarBytes(filtros));
            }

            // One row for the status: 650 in processes, 900 bought, 200 sold, 700 in stock and available.
            Assert.Contains(string.Format("<td>FOSFATADOS</td><td>{0}</td><td>FERTILIZANTE MAP</td><td>AGROIMPORT</td><td>EMBARCADO</td><td>{1}</td><td>{2}</td><td>{3}</td><td>{4}</td><td>{4}</td>",
                codProduto, 650.00m, 900.0000m, 200.0000m, 700.0000m), relatorio);
        }
    }
}
