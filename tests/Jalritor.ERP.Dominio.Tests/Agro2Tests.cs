using System;
using System.Collections.Generic;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoQuebraTecnicaQuinzenal;
using Jalritor.ERP.Dominio.Relatorios.ProducoesSementes;
using Jalritor.ERP.Dominio.Relatorios.ProducoesSementes.ModelView;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The seed and grain reports and the pesticide integrations' loaders brought in by the last
    /// agro pass, on the context over the SQL Server stand-in.
    /// </summary>
    public class Agro2Tests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public Agro2Tests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
                CriarTabelas(db, "TAB_Produtos", "TAB_Clientes", "TAB_Embalagens", "TAB_ProdutosLotesDetalhes", "TAB_ProducoesSementes", "TAB_ProducoesSementesItens",
                    "TAB_ProducoesSementesStatus", "TAB_ProducoesSementesEtapas", "TAB_ProducoesSementesItensEtapas", "TAB_ProducoesSementesItensInscricoesCampos",
                    "TAB_ProducoesSementesInsumos", "TAB_ProdutosGraos", "TAB_Romaneios", "TAB_Umidade", "TAB_Notas", "TAB_NotasItens", "TAB_NaturezaOperacao");
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Creates the tables as the model describes them (the model's own CREATE TABLE script),
        /// leaving out the keys between tables; "agrotoxico.TAB_X" names another schema than dbo.
        /// </summary>
        private static void CriarTabelas(DataBaseEntities db, params string[] tabelas)
        {
            string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
            foreach (string tabela in tabelas)
            {
                string[] partes = tabela.Contains(".") ? tabela.Split('.') : new[] { "dbo", tabela };
                var criar = Regex.Match(script, @"create table \[" + partes[0] + @"\]\.\[" + partes[1] + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                Assert.True(criar.Success, tabela);
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
            }
        }

        [Fact]
        public void ProducoesSementesListaAProducaoDoLoteComSeusItensESemACancelada()
        {
            int codLote;
            using (var db = Abrir())
            {
                var origem = new TAB_Produtos { Descricao = "SOJA BRUTA PRODUTOR", UnidadeVenda = "KG" };
                var semente = new TAB_Produtos { Descricao = "SEMENTE SOJA BRS 1010", UnidadeVenda = "SC" };
                var produtor = new TAB_Clientes { Descricao = "FAZENDA BOA SAFRA" };
                var embalagem = new TAB_Embalagens { Descricao = "SACO 40 KG" };
                var status = new TAB_ProducoesSementesStatus { Descricao = "BENEFICIADA" };
                db.Set<TAB_Produtos>().AddRange(new[] { origem, semente });
                db.Set<TAB_Clientes>().Add(produtor);
                db.Set<TAB_Embalagens>().Add(embalagem);
                db.Set<TAB_ProducoesSementesStatus>().Add(status);
                db.SaveChanges();
                codLote = semente.Cod;
                db.Set<TAB_ProdutosLotesDetalhes>().Add(new TAB_ProdutosLotesDetalhes { CodProdutos = semente.Cod, Lote = "L-77", CodEmbalagens = embalagem.Cod, PesoPorEmbalagem = 40m, BoletimAnalise = "BA-2026/15" });

                foreach (var situacao in new[] { "N", "C" })
                {
                    var producao = new TAB_ProducoesSementes { CodEmpresas = 1, CodProdutos = origem.Cod, CodClientes = produtor.Cod, CodProducoesSementesStatus = status.Cod,
                        Situacao = situacao, Safra = 2026, Quantidade = 30000m, DataCriacao = new DateTime(2026, 3, 10) };
                    db.Set<TAB_ProducoesSementes>().Add(producao);
                    db.SaveChanges();
                    db.Set<TAB_ProducoesSementesItens>().Add(new TAB_ProducoesSementesItens { CodProducoesSementes = producao.Cod, CodProdutos = semente.Cod, Lote = "L-77", Quantidade = 500m });
                    db.Set<TAB_ProducoesSementesItens>().Add(new TAB_ProducoesSementesItens { CodProducoesSementes = producao.Cod, CodProdutos = semente.Cod, Lote = "L-78", Quantidade = 250m });
                }
                db.SaveChanges();
            }

            string relatorio;
            using (var db = Abrir())
            {
                var filtros = new FiltrosProducoesSementes { CodProdutosLote = codLote, ProdutosLote = "SEMENTE SOJA BRS 1010", Lote = "L-77", Situacao = "N", Empresas = "1 - MATRIZ",
                    ModoImpressao = Jalritor.Util.ModoImpressao.WORD };
                relatorio = Encoding.UTF8.GetString(new RelatorioProducoesSementes(null, db).GerarBytes(filtros));
            }

            // One production (the cancelled one stays out), its two lots summed, the status, the
            // producer and the bulletin of its lot's details.
            Assert.Equal(1, Regex.Matches(relatorio, "FAZENDA BOA SAFRA").Count);
            Assert.Contains("<td>BA-2026/15</td><td>BENEFICIADA</td><td>N</td>", relatorio);
            Assert.Contains(string.Format("<td>{0}</td></tr>", 750m.ToString("0.000")), relatorio);
            // The lot L-77's item: 500 sacks of 40 kg in its package; L-78 has no details.
            Assert.Contains(string.Format("<td>L-77</td><td>2026</td><td>SC</td><td>{0}</td><td>SACO 40 KG</td><td>20000", 500m.ToString("0.000")), relatorio);
            Assert.Contains(string.Format("<td>L-78</td><td>2026</td><td>SC</td><td>{0}</td><td></td><td></td><td></td></tr>", 250m.ToString("0.000")), relatorio);
        }

        [Fact]
        public void ExtratoQuinzenalCobraRecepcaoArmazenagemEQuebraSobreOSaldoAntesDaQuinzena()
        {
            int codProduto, codCliente;
            using (var db = Abrir())
            {
                var produto = new TAB_Produtos { Descricao = "MILHO DEPOSITO", PesoSaco = 60m };
                var depositante = new TAB_Clientes { Descricao = "SITIO DEPOSITANTE" };
                var venda = new TAB_NaturezaOperacao { Descricao = "VENDA DE GRAOS DEPOSITADOS" };
                db.Set<TAB_Produtos>().Add(produto);
                db.Set<TAB_Clientes>().Add(depositante);
                db.Set<TAB_NaturezaOperacao>().Add(venda);
                db.SaveChanges();
                codProduto = produto.Cod;
                codCliente = depositante.Cod;
                db.Set<TAB_ProdutosGraos>().Add(new TAB_ProdutosGraos { CodProdutos = produto.Cod, PercentualTaxaQuebraTecnicaDiariaPeso = 0.5m, ValorTaxaArmazenagemDiariaSC = 0.10m });
                db.Set<TAB_Umidade>().Add(new TAB_Umidade { CodEmpresas = 7, CodCulturasTiposUmidade = 2, PercentualInicial = 0m, PercentualFinal = 14m, ValorTaxaRecebimentoSC = 0.80m });
                db.Set<TAB_Umidade>().Add(new TAB_Umidade { CodEmpresas = 7, CodCulturasTiposUmidade = 2, PercentualInicial = 14.01m, PercentualFinal = 30m, ValorTaxaRecebimentoSC = 1.50m });
                // 30,000 kg come in on 3 March at 13% moisture; a cancelled weighing counts nothing.
                db.Set<TAB_Romaneios>().Add(new TAB_Romaneios { CodEmpresas = 7, CodClientes = depositante.Cod, CodProdutos = produto.Cod, Numero = 901, Safra = 2026, DataEmissao = new DateTime(2026, 3, 3),
                    PesoBruto = 31000, PesoLiquido = 30000, PercentualUmidade = 13m, CodCulturasTiposUmidade = 2, NFP = "4455", Status = 1 });
                db.Set<TAB_Romaneios>().Add(new TAB_Romaneios { CodEmpresas = 7, CodClientes = depositante.Cod, CodProdutos = produto.Cod, Numero = 902, Safra = 2026, DataEmissao = new DateTime(2026, 3, 5),
                    PesoBruto = 9000, PesoLiquido = 8000, PercentualUmidade = 13m, CodCulturasTiposUmidade = 2, Status = 3 });
                // 10,000 kg leave on a sale note of 20 March.
                var nota = new TAB_Notas { CodEmpresas = 7, CodClientes = depositante.Cod, CodNaturezaOperacao = venda.Cod, NumeroNota = 3300, DataEmissao = new DateTime(2026, 3, 20), Situacao = "N", Tipo = true };
                db.Set<TAB_Notas>().Add(nota);
                db.SaveChanges();
                db.Set<TAB_NotasItens>().Add(new TAB_NotasItens { CodNotas = nota.Cod, CodProdutos = produto.Cod, QuantidadeLiquida = 10000m, Safra = 2026 });
                db.SaveChanges();
            }

            string relatorio;
            using (var db = Abrir())
            {
                var filtros = new FiltrosExtratoQuebraTecnicaQuinzenal { CodEmpresas = new List<int> { 7 }, Empresa = new List<string> { "7 - ARMAZEM" }, CodClientes = codCliente,
                    ClienteCodigoDescricao = "SITIO DEPOSITANTE", CodProdutos = codProduto, Safra = 2026, ModoImpressao = Jalritor.Util.ModoImpressao.WORD };
                relatorio = Encoding.UTF8.GetString(new ExtratoQuebraTecnicaQuinzenal(null, db).GerarBytes(filtros));
            }

            Assert.DoesNotContain("Romaneio 902", relatorio);
            // Receiving: 500 sacks at 0.80 of the 13% band.
            Assert.Matches(@"<h2>MV_ResumoRecepcao</h2>.*<tr><td>30000</td><td>500</td><td>400[,.]0*</td><td>0[,.]80*</td></tr>", relatorio);
            // The fortnight of 16 March charges storage on the 500 sacks held before it and takes
            // 0.5% of the 30,000 kg as shrinkage.
            Assert.Matches(@"<h2>MV_ResumoArmazenagem</h2>.*<tr><td>500</td><td>50[,.]0*</td>", relatorio);
            Assert.Matches(@"<h2>MV_ResumoQuebraTecnica</h2>.*<tr><td>30000[,.]0*</td><td>150[,.]0*</td>", relatorio);
            // The sale then leaves 30,000 - 150 - 10,000 kg.
            Assert.Matches(@"NF 3300 - VENDA DE GRAOS DEPOSITADOS</td><td>VENDA DE GRAOS DEPOSITADOS</td><td>-10000[,.]0*</td>(<td>[^<]*</td>){6}<td>29850[,.]0*</td><td>19850[,.]0*</td>", relatorio);
        }
    }
}
