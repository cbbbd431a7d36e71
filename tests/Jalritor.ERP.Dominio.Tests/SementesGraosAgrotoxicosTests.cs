/*
 * Runs the seed, grain and pesticide code on rows seeded into the ERP database of the
 * SqlServerStub fixture and checks what comes out. Two reports are rendered in WORD mode and
 * searched as UTF-8 text; the state systems' note and prescription builders are checked field by
 * field; a statement's loading step, a seed grid's session and a portal import step are reached
 * through their own members, some by reflection. The constructor creates every table these paths
 * touch through CriarTabelas, so the columns follow the model. Code that needs the web runtime or
 * the configured connection string gets it from RequisicaoWeb or ConexaoPadrao, each undone in a
 * finally block.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data.Entity.Infrastructure;
using System.Reflection;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Notas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Receitas;
using Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoFisicoFinanceiro;
using Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoQuebraTecnicaQuinzenal;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using TipoIntegracao = Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados.TipoIntegracao;
using Jalritor.ERP.Dominio.Relatorios.ProducoesSementes;
using Jalritor.ERP.Dominio.Relatorios.ProducoesSementes.ModelView;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The seed and grain reports and the pesticide integrations' loaders, on the context over the
    /// SQL Server stand-in.
    /// </summary>
    public class SementesGraosAgrotoxicosTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// Class fixture giving the connection strings for the server's default database (no
        /// argument) and for ERP.
        /// </summary>
        private readonly SqlServerStub _servidor;

        public SementesGraosAgrotoxicosTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // Runs on the default connection because ERP may not exist yet; the guard makes
                // each later constructor's repeat a no-op.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            // The list includes tables that no test seeds; they are created too, so code reading
            // them finds them present and empty.
            using (var db = Abrir())
                CriarTabelas(db, "TAB_Produtos", "TAB_Clientes", "TAB_Embalagens", "TAB_ProdutosLotesDetalhes", "TAB_ProducoesSementes", "TAB_ProducoesSementesItens",
                    "TAB_ProducoesSementesStatus", "TAB_ProducoesSementesEtapas", "TAB_ProducoesSementesItensEtapas", "TAB_ProducoesSementesItensInscricoesCampos",
                    "TAB_ProducoesSementesInsumos", "TAB_ProdutosGraos", "TAB_Romaneios", "TAB_Umidade", "TAB_Notas", "TAB_NotasItens", "TAB_NaturezaOperacao",
                    "TAB_Empresas", "TAB_Cidades", "TAB_NotasReferenciadas", "TAB_ProdutosAgrotoxicosIntegracoes", "TAB_ProdutosSementesIntegracoesEstaduais", "TAB_Categorias",
                    "TAB_CategoriaSementesIntegracoesEstaduais", "agrotoxico.TAB_NotasIntegracoes",
                    "agrotoxico.TAB_ReceitaAgronomica", "agrotoxico.TAB_ART", "TAB_ClientesLocaisAplicacao", "TAB_ClientesInscricoes", "agrotoxico.TAB_ReceitaAgronomicaRecomendacoes",
                    "agrotoxico.TAB_ReceitaDiagnosticos", "agrotoxico.TAB_Diagnosticos", "agrotoxico.TAB_Receita", "agrotoxico.TAB_DiagnosticosIntegracoes", "TAB_CulturasIntegracoes",
                    "agrotoxico.TAB_UnidadesMedidasIntegracoes", "agrotoxico.TAB_TiposAplicacaoAgrotoxicosIntegracoes", "agrotoxico.TAB_ReceitaAgronomicaIntegracoes",
                    "TAB_ContratosGraos", "TAB_FinanceiroTitulos", "TAB_FinanceiroTitulosPagamentos",
                    "TAB_SementesTermoAditivoLotes", "TAB_SementesTratamentos", "TAB_ProdutosAgrotoxicos");
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Creates the tables as the model describes them (the model's own CREATE TABLE script),
        /// leaving out the keys between tables; "agrotoxico.TAB_X" names another schema than dbo.
        /// </summary>
        private static void CriarTabelas(DataBaseEntities db, params string[] tabelas)
        {
            // EF's CREATE script for the whole model, computed once per call and searched once per
            // table.
            string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
            foreach (string tabela in tabelas)
            {
                // "agrotoxico.TAB_X" splits into schema and table; a name without a dot goes to
                // dbo.
                string[] partes = tabela.Contains(".") ? tabela.Split('.') : new[] { "dbo", tabela };
                // The names go into the pattern as they are; they hold only letters, digits,
                // underscores and the one dot already split off, none of which has a special
                // meaning there. The lazy [\s\S]*? ends the match at the first ");", the end of
                // that table's statement.
                var criar = Regex.Match(script, @"create table \[" + partes[0] + @"\]\.\[" + partes[1] + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                // Failing here names the table missing from the model's script, which a later SQL
                // error would not.
                Assert.True(criar.Success, tabela);
                // OBJECT_ID takes the schema-qualified name as given, so the guard works for both
                // schemas; an existing table is kept with its rows, which later tests will see.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
            }
        }

        /// <summary>
        /// Two productions that differ only by Situacao, "N" and "C", each hold items of lots L-77
        /// (500) and L-78 (250). Filtered by lot L-77 and situation N, the report must list one
        /// production with both of its items, so the lot picks the production and not the item
        /// rows.
        /// </summary>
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
                // codLote is the seed product's Cod: the filter's CodProdutosLote names the lot's
                // product, not a lot row.
                codLote = semente.Cod;
                // Only L-77 gets a details row (package SACO 40 KG, 40 per package, bulletin
                // BA-2026/15); L-78 has none.
                db.Set<TAB_ProdutosLotesDetalhes>().Add(new TAB_ProdutosLotesDetalhes { CodProdutos = semente.Cod, Lote = "L-77", CodEmbalagens = embalagem.Cod, PesoPorEmbalagem = 40m, BoletimAnalise = "BA-2026/15" });

                // Each production is saved first so its Cod exists for its items; the items of
                // both productions are saved by the final SaveChanges.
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
                // Situacao "N" is what keeps the cancelled production out; Empresas is given as
                // the captioned text and ModoImpressao WORD makes GerarBytes return text.
                var filtros = new FiltrosProducoesSementes { CodProdutosLote = codLote, ProdutosLote = "SEMENTE SOJA BRS 1010", Lote = "L-77", Situacao = "N", Empresas = "1 - MATRIZ",
                    ModoImpressao = Jalritor.Util.ModoImpressao.WORD };
                // The first constructor argument is null; the bytes are read as UTF-8 so that the
                // rendered cells can be searched as text.
                relatorio = Encoding.UTF8.GetString(new RelatorioProducoesSementes(null, db).GerarBytes(filtros));
            }

            // One production (the cancelled one stays out), its two lots summed, the status, the
            // producer and the bulletin of its lot's details.
            Assert.Equal(1, Regex.Matches(relatorio, "FAZENDA BOA SAFRA").Count);
            Assert.Contains("<td>BA-2026/15</td><td>BENEFICIADA</td><td>N</td>", relatorio);
            // The production's total is 500 + 250 = 750, printed with three decimals in the
            // current culture, the same way the assert formats it.
            Assert.Contains(string.Format("<td>{0}</td></tr>", 750m.ToString("0.000")), relatorio);
            // The lot L-77's item: 500 sacks of 40 kg in its package; L-78 has no details.
            Assert.Contains(string.Format("<td>L-77</td><td>2026</td><td>SC</td><td>{0}</td><td>SACO 40 KG</td><td>20000", 500m.ToString("0.000")), relatorio);
            // Compared with L-77, whose 500 × 40 = 20,000 kg comes from its details'
            // PesoPorEmbalagem, L-78 has no details, so its package, weight and bulletin cells are
            // empty and the row ends right after them.
            Assert.Contains(string.Format("<td>L-78</td><td>2026</td><td>SC</td><td>{0}</td><td></td><td></td><td></td></tr>", 250m.ToString("0.000")), relatorio);
        }

        /// <summary>
        /// Fortnightly deposit statement: the receiving fee comes from the moisture band, while
        /// daily storage and shrinkage come from the product's grain rates, charged on the balance
        /// held before each fortnight and then reduced by the sale.
        /// </summary>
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
                // Daily rates: 0.5% of the weight as shrinkage and 0.10 per sack for storage, a
                // sack being the product's PesoSaco of 60 kg.
                db.Set<TAB_ProdutosGraos>().Add(new TAB_ProdutosGraos { CodProdutos = produto.Cod, PercentualTaxaQuebraTecnicaDiariaPeso = 0.5m, ValorTaxaArmazenagemDiariaSC = 0.10m });
                // Two moisture bands for company 7 and moisture type 2: up to 14% at 0.80 per sack
                // and from 14.01% at 1.50; the 13% weighing falls in the first band.
                db.Set<TAB_Umidade>().Add(new TAB_Umidade { CodEmpresas = 7, CodCulturasTiposUmidade = 2, PercentualInicial = 0m, PercentualFinal = 14m, ValorTaxaRecebimentoSC = 0.80m });
                db.Set<TAB_Umidade>().Add(new TAB_Umidade { CodEmpresas = 7, CodCulturasTiposUmidade = 2, PercentualInicial = 14.01m, PercentualFinal = 30m, ValorTaxaRecebimentoSC = 1.50m });
                // 30,000 kg come in on 3 March at 13% moisture; a cancelled weighing counts nothing.
                db.Set<TAB_Romaneios>().Add(new TAB_Romaneios { CodEmpresas = 7, CodClientes = depositante.Cod, CodProdutos = produto.Cod, Numero = 901, Safra = 2026, DataEmissao = new DateTime(2026, 3, 3),
                    PesoBruto = 31000, PesoLiquido = 30000, PercentualUmidade = 13m, CodCulturasTiposUmidade = 2, NFP = "4455", Status = 1 });
                // Status 3 on weighing 902 is the case the test asserts never reaches the
                // statement.
                db.Set<TAB_Romaneios>().Add(new TAB_Romaneios { CodEmpresas = 7, CodClientes = depositante.Cod, CodProdutos = produto.Cod, Numero = 902, Safra = 2026, DataEmissao = new DateTime(2026, 3, 5),
                    PesoBruto = 9000, PesoLiquido = 8000, PercentualUmidade = 13m, CodCulturasTiposUmidade = 2, Status = 3 });
                // 10,000 kg leave on a sale note of 20 March.
                var nota = new TAB_Notas { CodEmpresas = 7, CodClientes = depositante.Cod, CodNaturezaOperacao = venda.Cod, NumeroNota = 3300, DataEmissao = new DateTime(2026, 3, 20), Situacao = "N", Tipo = true };
                db.Set<TAB_Notas>().Add(nota);
                db.SaveChanges();
                // The sale note's item takes 10,000 kg out; it appears as -10000 on the movement
                // line.
                db.Set<TAB_NotasItens>().Add(new TAB_NotasItens { CodNotas = nota.Cod, CodProdutos = produto.Cod, QuantidadeLiquida = 10000m, Safra = 2026 });
                db.SaveChanges();
            }

            string relatorio;
            using (var db = Abrir())
            {
                // Filters by company 7, the depositor, the product and harvest 2026; WORD mode
                // makes the bytes readable text.
                var filtros = new FiltrosExtratoQuebraTecnicaQuinzenal { CodEmpresas = new List<int> { 7 }, Empresa = new List<string> { "7 - ARMAZEM" }, CodClientes = codCliente,
                    ClienteCodigoDescricao = "SITIO DEPOSITANTE", CodProdutos = codProduto, Safra = 2026, ModoImpressao = Jalritor.Util.ModoImpressao.WORD };
                relatorio = Encoding.UTF8.GetString(new ExtratoQuebraTecnicaQuinzenal(null, db).GerarBytes(filtros));
            }

            // Worked numbers for the asserts below: 30,000 kg / 60 kg = 500 sacks; receiving 500 ×
            // 0.80 = 400; storage 500 × 0.10 = 50; shrinkage 30,000 × 0.5% = 150 kg, leaving
            // 29,850; after the sale 29,850 − 10,000 = 19,850. Weighing 902 must produce no line
            // at all.
            Assert.DoesNotContain("Romaneio 902", relatorio);
            // Receiving: 500 sacks at 0.80 of the 13% band.
            Assert.Matches(@"<h2>MV_ResumoRecepcao</h2>.*<tr><td>30000</td><td>500</td><td>400[,.]0*</td><td>0[,.]80*</td></tr>", relatorio);
            // The fortnight of 16 March charges storage on the 500 sacks held before it and takes
            // 0.5% of the 30,000 kg as shrinkage.
            Assert.Matches(@"<h2>MV_ResumoArmazenagem</h2>.*<tr><td>500</td><td>50[,.]0*</td>", relatorio);
            // [,.] accepts either decimal separator, since numbers print in the current culture;
            // without RegexOptions.Singleline the ".*" cannot cross a newline, so each heading and
            // its row must share a line of the output.
            Assert.Matches(@"<h2>MV_ResumoQuebraTecnica</h2>.*<tr><td>30000[,.]0*</td><td>150[,.]0*</td>", relatorio);
            // The sale then leaves 30,000 - 150 - 10,000 kg.
            Assert.Matches(@"NF 3300 - VENDA DE GRAOS DEPOSITADOS</td><td>VENDA DE GRAOS DEPOSITADOS</td><td>-10000[,.]0*</td>(<td>[^<]*</td>){6}<td>29850[,.]0*</td><td>19850[,.]0*</td>", relatorio);
        }

        /// <summary>
        /// The SISDEV note builder sends only products that have a SISDEV integration code, sums
        /// the lines of the same lot into one item, and carries over the id and flag of a lot
        /// already integrated.
        /// </summary>
        [Fact]
        public void NotaParaOSistemaEstadualLevaOsLotesDosAgrotoxicosRegistradosComOQueJaFoiIntegrado()
        {
            int codEmpresa, codNota;
            using (var db = Abrir())
            {
                var cuiaba = new TAB_Cidades { Descricao = "CUIABA", Estado = "MT", CodCidadeIBGE = 5103403 };
                var goiania = new TAB_Cidades { Descricao = "GOIANIA", Estado = "GO", CodCidadeIBGE = 5208707 };
                db.Set<TAB_Cidades>().AddRange(new[] { cuiaba, goiania });
                db.SaveChanges();
                // Company in MT and client in GO, so ClienteForaEstado must be true; the company's
                // CNPJ comes out below without punctuation.
                var empresa = new TAB_Empresas { Descricao = "REVENDA AGRO", CNPJ = "11.222.333/0001-81", HashAcessoSISDEV = "H4SH", CodCidades = cuiaba.Cod };
                // Renasem "go 1234 2020" must come out as "GO-1234/2020": uppercased, state joined
                // to the number with "-" and the year with "/".
                var cliente = new TAB_Clientes { Descricao = "JOAO PRODUTOR", TipoPessoa = false, CPF = "123.456.789-09", Endereco = "ROD. BR 070", Bairro = "ZONA RURAL", CodCidades = goiania.Cod, Renasem = "go 1234 2020" };
                var venda = new TAB_NaturezaOperacao { Descricao = "VENDA", VendaMercadorias = true };
                var herbicida = new TAB_Produtos { Descricao = "HERBICIDA 20L", UnidadeVenda = "GL", NCM = "38089329" };
                var adubo = new TAB_Produtos { Descricao = "ADUBO 50KG", UnidadeVenda = "SC" };
                db.Set<TAB_Empresas>().Add(empresa);
                db.Set<TAB_Clientes>().Add(cliente);
                db.Set<TAB_NaturezaOperacao>().Add(venda);
                db.Set<TAB_Produtos>().AddRange(new[] { herbicida, adubo });
                db.SaveChanges();
                codEmpresa = empresa.Cod;
                // The herbicide's SISDEV code 555 is the CodigoIntegracaoProduto expected on its
                // items.
                db.Set<TAB_ProdutosAgrotoxicosIntegracoes>().Add(new TAB_ProdutosAgrotoxicosIntegracoes { CodProdutos = herbicida.Cod, TipoIntegracao = TipoIntegracao.SISDEV, CodigoIntegracao = 555, CodigoVolumeEmbalagem = 9 });
                var nota = new TAB_Notas { CodEmpresas = empresa.Cod, CodClientes = cliente.Cod, CodNaturezaOperacao = venda.Cod, NumeroNota = 7101, Serie = "1", DataEmissao = new DateTime(2026, 5, 2), Situacao = "N", Tipo = true };
                db.Set<TAB_Notas>().Add(nota);
                db.SaveChanges();
                codNota = nota.Cod;
                // The same lot on two lines, another lot, and a product no integration knows.
                db.Set<TAB_NotasItens>().Add(new TAB_NotasItens { CodNotas = nota.Cod, CodProdutos = herbicida.Cod, Lote = "H-1", QuantidadeLiquida = 4m });
                db.Set<TAB_NotasItens>().Add(new TAB_NotasItens { CodNotas = nota.Cod, CodProdutos = herbicida.Cod, Lote = "H-1", QuantidadeLiquida = 6m });
                db.Set<TAB_NotasItens>().Add(new TAB_NotasItens { CodNotas = nota.Cod, CodProdutos = herbicida.Cod, Lote = "H-2", QuantidadeLiquida = 3m });
                // The fertilizer line has no integration row, which is why only two items go out:
                // H-1 and H-2.
                db.Set<TAB_NotasItens>().Add(new TAB_NotasItens { CodNotas = nota.Cod, CodProdutos = adubo.Cod, Lote = "A-9", QuantidadeLiquida = 50m });
                // H-1 went through before and got its id.
                db.Set<agrotoxico_TAB_NotasIntegracoes>().Add(new agrotoxico_TAB_NotasIntegracoes { CodNotas = nota.Cod, CodProdutos = herbicida.Cod, Lote = "H-1", TipoIntegracao = TipoIntegracao.SISDEV, IDIntegracao = 88, Integrado = true });
                db.SaveChanges();
            }

            List<Nota> notas;
            using (var db = Abrir())
                notas = new IntegrarNotas(db).MontaClasseEnvio(TipoIntegracao.SISDEV, codEmpresa, new List<int> { codNota }, false);

            var enviada = Assert.Single(notas);
            // CNPJ and CPF lose their dots, slash and dashes, keeping digits only.
            Assert.Equal("11222333000181", enviada.CNPJEmpresa);
            Assert.Equal("12345678909", enviada.CPFCNPJCliente);
            Assert.Equal(TipoOperacao.VendaMercadorias, enviada.TipoOperacao);
            Assert.True(enviada.ClienteForaEstado);
            Assert.Equal("GO-1234/2020", enviada.ClienteRenasem);
            // The note is not integrated as a whole, even though one of its lots is.
            Assert.False(enviada.Integrada);
            Assert.Equal(2, enviada.NotaItens.Count);
            var h1 = enviada.NotaItens.Single(x => x.NumeroLote == "H-1");
            // H-1's two lines, 4 and 6, come out as one item of 10.
            Assert.Equal(10, h1.Quantidade);
            Assert.Equal(555, h1.CodigoIntegracaoProduto);
            Assert.Equal(88, h1.IDIntegracao);
            Assert.True(h1.Integrado);
            // H-2 has no integration row, so it goes out not integrated and carries no saved id.
            Assert.False(enviada.NotaItens.Single(x => x.NumeroLote == "H-2").Integrado);
        }

        /// <summary>
        /// The SIGEN prescription builder: the technician's CPF and IBGE city, the client's
        /// document, the application site's SIGEN code, and for each diagnosis the product, crop
        /// and diagnosis codes of SIGEN together with the technique's dosage, epoch and safety
        /// interval.
        /// </summary>
        [Fact]
        public void ReceitaParaOSistemaEstadualLevaTecnicoLocalEDiagnosticosPelosCodigosDaIntegracao()
        {
            int codReceita;
            using (var db = Abrir())
            {
                var cidade = new TAB_Cidades { Descricao = "CHAPECO", Estado = "SC", CodCidadeIBGE = 4204202 };
                db.Set<TAB_Cidades>().Add(cidade);
                db.SaveChanges();
                var tecnico = new agrotoxico_TAB_ART { Descricao = "ENG. AGRONOMO SILVA", CPF = "987.654.321-00", CodCidades = cidade.Cod };
                var cliente = new TAB_Clientes { Descricao = "AGRICULTOR SOUZA", TipoPessoa = false, CPF = "111.222.333-96" };
                var fungicida = new TAB_Produtos { Descricao = "FUNGICIDA 5L", RegistroMinisterio = "01234" };
                var diagnostico = new agrotoxico_TAB_Diagnosticos { Descricao = "FERRUGEM ASIATICA" };
                db.Set<agrotoxico_TAB_ART>().Add(tecnico);
                db.Set<TAB_Clientes>().Add(cliente);
                db.Set<TAB_Produtos>().Add(fungicida);
                db.Set<agrotoxico_TAB_Diagnosticos>().Add(diagnostico);
                db.SaveChanges();
                // The application site's SIGEN code 31 is what CodigoIntegracaoLocalAplicacao must
                // carry.
                var local = new TAB_ClientesLocaisAplicacao { CodClientes = cliente.Cod, Descricao = "TALHAO NORTE", TipoIntegracao = TipoIntegracao.SIGEN, CodigoIntegracao = 31, Ativo = true };
                var tecnica = new agrotoxico_TAB_Receita { Ativo = true, CodCulturas = 4, CodProdutos = fungicida.Cod, CodTiposAplicacaoAgrotoxicos = 2, IntervaloSeguranca = "30 DIAS", Orientacao = "APLICAR NO INICIO" };
                db.Set<TAB_ClientesLocaisAplicacao>().Add(local);
                db.Set<agrotoxico_TAB_Receita>().Add(tecnica);
                db.SaveChanges();
                var receitaDiagnostico = new agrotoxico_TAB_ReceitaDiagnosticos { CodReceita = tecnica.Cod, CodDiagnosticos = diagnostico.Cod, Dosagem = 0.5m, Epoca = "R1" };
                db.Set<agrotoxico_TAB_ReceitaDiagnosticos>().Add(receitaDiagnostico);
                db.Set<TAB_ProdutosAgrotoxicosIntegracoes>().Add(new TAB_ProdutosAgrotoxicosIntegracoes { CodProdutos = fungicida.Cod, TipoIntegracao = TipoIntegracao.SIGEN, CodigoIntegracao = 777 });
                // A SISDEV code 999 for the same product must be ignored for SIGEN; 777 is
                // expected.
                db.Set<TAB_ProdutosAgrotoxicosIntegracoes>().Add(new TAB_ProdutosAgrotoxicosIntegracoes { CodProdutos = fungicida.Cod, TipoIntegracao = TipoIntegracao.SISDEV, CodigoIntegracao = 999 });
                // Crop 4, the technique's CodCulturas, maps to "C-SOJA" for SIGEN; the diagnosis
                // maps to "D-FERR" on the next line.
                db.Set<TAB_CulturasIntegracoes>().Add(new TAB_CulturasIntegracoes { CodCulturas = 4, TipoIntegracao = TipoIntegracao.SIGEN, CodigoIntegracao = "C-SOJA" });
                db.Set<agrotoxico_TAB_DiagnosticosIntegracoes>().Add(new agrotoxico_TAB_DiagnosticosIntegracoes { CodDiagnosticos = diagnostico.Cod, TipoIntegracao = TipoIntegracao.SIGEN, CodigoIntegracao = "D-FERR" });
                var receita = new agrotoxico_TAB_ReceitaAgronomica { CodClientes = cliente.Cod, CodArt = tecnico.Cod, CodClientesLocaisAplicacao = local.Cod, NumeroArt = "ART-55", DataEmissao = new DateTime(2026, 6, 1), Situacao = "N" };
                db.Set<agrotoxico_TAB_ReceitaAgronomica>().Add(receita);
                db.SaveChanges();
                // The recommendation links the prescription to the technique's diagnosis row, from
                // which dosage 0.5, epoch R1 and the technique's interval "30 DIAS" are sent.
                db.Set<agrotoxico_TAB_ReceitaAgronomicaRecomendacoes>().Add(new agrotoxico_TAB_ReceitaAgronomicaRecomendacoes { CodReceitaAgronomica = receita.Cod, CodReceitaDiagnosticos = receitaDiagnostico.Cod,
                    CodProdutos = fungicida.Cod, Quantidade = 4m, AreaTratar = 20m });
                db.SaveChanges();
                codReceita = receita.Cod;
            }

            List<Receita> receitas;
            using (var db = Abrir())
            {
                var integrar = new IntegrarReceitas(db, TipoIntegracao.SIGEN);
                // The class offers the sending only (to the state's host); the prescriptions it
                // builds for it are read here.
                var montaClasseEnvio = typeof(IntegrarReceitas).GetMethod("MontaClasseEnvio", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
                // The private method takes the list of prescription codes and returns the objects
                // built for sending; Invoke returns object, hence the cast.
                receitas = (List<Receita>)montaClasseEnvio.Invoke(integrar, new object[] { new List<int> { codReceita } });
            }

            var enviada = Assert.Single(receitas);
            // Without a number of its own the prescription goes by its code.
            Assert.Equal(codReceita.ToString(), enviada.NumeroReceitaIntegracao);
            // Digits only, taken from the technician's row, with the IBGE code of the technician's
            // city on the next line.
            Assert.Equal("98765432100", enviada.CPFTecnico);
            Assert.Equal(4204202, enviada.CodigoIBGEMunicipioTecnico);
            Assert.Equal("11122233396", enviada.CPFCNPJCliente);
            Assert.Equal(31, enviada.CodigoIntegracaoLocalAplicacao);
            var diagnosticoEnviado = Assert.Single(enviada.Diagnosticos);
            Assert.Equal(777, diagnosticoEnviado.CodigoIntegracaoProduto);
            Assert.Equal("C-SOJA", diagnosticoEnviado.CodigoIntegracaoCultura);
            Assert.Equal("D-FERR", diagnosticoEnviado.CodigoIntegracaoDiagnostico);
            Assert.Equal(0.5m, diagnosticoEnviado.Dosagem);
            Assert.Equal("R1", diagnosticoEnviado.EpocaAplicacao);
            Assert.Equal("30 DIAS", diagnosticoEnviado.IntervaloSeguranca);
        }

        /// <summary>
        /// The statement opens a context of its own on the connection string named
        /// DataBaseEntities (the web host's Web.config holds it): it points at the stand-in while
        /// the test runs; the returned action puts things back.
        /// </summary>
        private Action ConexaoPadrao()
        {
            // The collection loaded from configuration, which is edited in place here and affects
            // the whole process.
            var conexoes = ConfigurationManager.ConnectionStrings;
            // Walks the collection's type and its base types, setting to false every bool field
            // whose name contains "readonly", since a configuration-loaded collection refuses
            // Remove and Add while it is read-only.
            for (var tipo = conexoes.GetType(); tipo != null; tipo = tipo.BaseType)
                foreach (var campo in tipo.GetFields(BindingFlags.Instance | BindingFlags.NonPublic).Where(c => c.FieldType == typeof(bool) && c.Name.IndexOf("readonly", StringComparison.OrdinalIgnoreCase) >= 0))
                    campo.SetValue(conexoes, false);
            conexoes.Remove("DataBaseEntities");
            // The entry points at this fixture's ERP database with the SqlClient provider.
            conexoes.Add(new ConnectionStringSettings("DataBaseEntities", _servidor.ConnectionString("ERP"), "System.Data.SqlClient"));
            // EF reads connection strings through its internal AppConfig, whose default instance
            // is kept in a static field; a new instance built over the edited collection replaces
            // it, or EF would keep using the old settings.
            var appConfig = typeof(System.Data.Entity.DbContext).Assembly.GetType("System.Data.Entity.Internal.AppConfig");
            var padrao = appConfig.GetField("_defaultInstance", BindingFlags.Static | BindingFlags.NonPublic);
            object anterior = padrao.GetValue(null);
            // The non-public constructor taking a ConnectionStringSettingsCollection is found by
            // its argument.
            padrao.SetValue(null, Activator.CreateInstance(appConfig, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public, null, new object[] { conexoes }, null));
            // Restoring drops the added entry and puts back the saved AppConfig instance; the
            // collection's read-only flags stay false.
            return () =>
            {
                conexoes.Remove("DataBaseEntities");
                padrao.SetValue(null, anterior);
            };
        }

        /// <summary>
        /// Two clients' grain contracts in the period, with the balances carried in from before it.
        /// Client A has a prior contract partly delivered, a new contract, a delivery with its bill
        /// and a payment; client B has a contract at price 0 that is delivered and then
        /// price-fixed.
        /// </summary>
        [Fact]
        public void ExtratoFisicoFinanceiroSegueEntregasFixacoesERecebimentosDesdeOSaldoAnterior()
        {
            int codProduto, codA, codB;
            using (var db = Abrir())
            {
                var produto = new TAB_Produtos { Descricao = "SOJA EM GRAOS", PesoSaco = 60m };
                var a = new TAB_Clientes { Descricao = "TRADING A", CNPJ = "11.111.111/0001-11" };
                var b = new TAB_Clientes { Descricao = "TRADING B", CNPJ = "22.222.222/0001-22" };
                var remessa = new TAB_NaturezaOperacao { Descricao = "REMESSA DE VENDA", RemessaEntregaFutura = true };
                var faturamento = new TAB_NaturezaOperacao { Descricao = "FIXACAO DE PRECO", VendaEntregaFutura = true };
                db.Set<TAB_Produtos>().Add(produto);
                db.Set<TAB_Clientes>().AddRange(new[] { a, b });
                db.Set<TAB_NaturezaOperacao>().AddRange(new[] { remessa, faturamento });
                db.SaveChanges();
                codProduto = produto.Cod; codA = a.Cod; codB = b.Cod;

                // Builds a contract of company 5 for the product with the delivery nature; a price
                // of 0 marks the contract whose price is still to be fixed.
                Func<int, string, DateTime, decimal, decimal?, TAB_ContratosGraos> contrato = (cliente, numero, data, quantidade, preco) =>
                    new TAB_ContratosGraos { CodEmpresas = 5, CodClientes = cliente, CodProdutos = produto.Cod, CodNaturezaOperacao = remessa.Cod, Numero = numero, Data = data, Quantidade = quantidade, ValorUnitario = preco, Safra = "2026" };
                var anterior = contrato(a.Cod, "CV-1", new DateTime(2026, 2, 1), 500m, 120m);
                var doPeriodo = contrato(a.Cod, "CV-2", new DateTime(2026, 3, 1), 1000m, 120m);
                var aFixar = contrato(b.Cod, "CV-3", new DateTime(2026, 3, 2), 600m, 0m);
                db.Set<TAB_ContratosGraos>().AddRange(new[] { anterior, doPeriodo, aFixar });
                db.SaveChanges();

                // Each note is saved before its item so the item can take the note's Cod; the item
                // ties quantity and value to the contract.
                Func<TAB_ContratosGraos, TAB_NaturezaOperacao, long, DateTime, decimal, decimal, TAB_Notas> nota = (ctr, nat, numero, data, quantidade, valor) =>
                {
                    var nt = new TAB_Notas { CodEmpresas = 5, CodClientes = ctr.CodClientes ?? 0, CodNaturezaOperacao = nat.Cod, NumeroNota = numero, DataEmissao = data, Situacao = "N", Tipo = true };
                    db.Set<TAB_Notas>().Add(nt);
                    db.SaveChanges();
                    db.Set<TAB_NotasItens>().Add(new TAB_NotasItens { CodNotas = nt.Cod, CodProdutos = produto.Cod, CodContratosGraos = ctr.Cod, QuantidadeLiquida = quantidade, ValorTotal = valor });
                    db.SaveChanges();
                    return nt;
                };
                // The note issued before the period: CV-1's 500 less this 200 leaves 300 to
                // deliver, with 400 owed, as the opening balance.
                nota(anterior, remessa, 10, new DateTime(2026, 2, 10), 200m, 400m);
                var entrega = nota(doPeriodo, remessa, 11, new DateTime(2026, 3, 5), 400m, 800m);
                nota(aFixar, remessa, 12, new DateTime(2026, 3, 6), 600m, 0m);
                nota(aFixar, faturamento, 13, new DateTime(2026, 3, 20), 600m, 1500m);

                // A bill of 800 on the period's delivery note; its payment of 300 is the
                // "Recebimento" line.
                var titulo = new TAB_FinanceiroTitulos { CodEmpresas = 5, CodClientes = a.Cod, CodNotas = entrega.Cod, Valor = 800m };
                db.Set<TAB_FinanceiroTitulos>().Add(titulo);
                db.SaveChanges();
                db.Set<TAB_FinanceiroTitulosPagamentos>().Add(new TAB_FinanceiroTitulosPagamentos { CodFinanceiroTitulos = titulo.Cod, Data = new DateTime(2026, 3, 10), Valor = 300m });
                db.SaveChanges();
            }

            // Must run before the loading step and be undone in finally, since it changes
            // configuration for the whole process.
            var restaura = ConexaoPadrao();
            List<MV_ExtratoFisicoFinanceiroVendasMovimento> linhas;
            List<MV_ExtratoFisicoFinanceiroMovimentoTotalizadores> totais;
            try
            {
                using (var db = Abrir())
                {
                    var extrato = new ExtratoFisicoFinanceiroVendas(null, db);
                    var filtros = new FiltrosExtratoFisicoFinanceiro { CodEmpresas = "5", Empresa = "5 - MATRIZ", CodProdutos = codProduto, Produto = "SOJA EM GRAOS",
                        DataInicial = new DateTime(2026, 3, 1), DataFinal = new DateTime(2026, 3, 31) };
                    // The statement is printed inside the web application; the lines it prints
                    // are read here, built by its own loading step.
                    var tipo = typeof(ExtratoFisicoFinanceiroVendas);
                    // The filters go straight into the private field that CarregarDados reads,
                    // bypassing the printing path.
                    tipo.GetField("_filtrosRelatorio", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(extrato, filtros);
                    tipo.GetMethod("CarregarDados", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(extrato, null);
                    linhas = (List<MV_ExtratoFisicoFinanceiroVendasMovimento>)tipo.GetField("_extratoFisicoFinanceiroMovimento", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(extrato);
                    // The totals list holds one entry for the whole statement, read after the
                    // load.
                    totais = (List<MV_ExtratoFisicoFinanceiroMovimentoTotalizadores>)tipo.GetField("totalizadoresSaldos", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(extrato);
                }
            }
            finally
            {
                restaura();
            }

            var deA = linhas.Where(x => x.CodClientes == codA).ToList();
            // February left 300 to deliver and 400 owed; the March contract adds 1,000, the
            // delivery takes 400 and owes 800 more, the payment brings 300.
            Assert.Equal(new[] { "Saldo Anterior", "REMESSA DE VENDA", "REMESSA DE VENDA", "Recebimento" }, deA.Select(x => x.HistoricoOperacao).ToArray());
            // A's SaldoEntregar: 500 − 200 = 300 to start, + 1,000 = 1,300, − 400 = 900, unchanged
            // by the payment.
            Assert.Equal(new[] { 300m, 1300m, 900m, 900m }, deA.Select(x => x.SaldoEntregar).ToArray());
            // A's SaldoFinanceiro: 400 to start, unchanged by the contract, + 800 = 1,200, − 300 =
            // 900.
            Assert.Equal(new[] { 400m, 400m, 1200m, 900m }, deA.Select(x => x.SaldoFinanceiro).ToArray());
            var deB = linhas.Where(x => x.CodClientes == codB).ToList();
            // The contract to fix is delivered to fix, then its price fixing is owed.
            Assert.Equal(new[] { 0m, 600m, 0m, 0m }, deB.Select(x => x.SaldoEntregar).ToArray());
            // B's 600 moves from to-deliver to to-fix on the delivery note, then leaves to-fix
            // when the price-fixing note bills 1,500.
            Assert.Equal(new[] { 0m, 0m, 600m, 0m }, deB.Select(x => x.SaldoFixar).ToArray());
            Assert.Equal(new[] { 0m, 0m, 0m, 1500m }, deB.Select(x => x.SaldoFinanceiro).ToArray());
            // The opening total is A's 400 alone; the closing total is A's 900 plus B's 1,500 =
            // 2,400.
            Assert.Equal(400m, totais.Single().SaldoFinanceiroInicialGeral);
            Assert.Equal(2400m, totais.Single().SaldoFinanceiroFinalGeral);
        }

        /// <summary>
        /// The term's saved lot must come back as a selected lot, with the new packing from the
        /// term row and the observation from its treatment.
        /// </summary>
        [Fact]
        public void LotesGravadosDoTermoAditivoVoltamSelecionadosPelaSessaoDaGrade()
        {
            int codTermo, codLote;
            using (var db = Abrir())
            {
                var tratamento = new TAB_SementesTratamentos { Descricao = "FUNGICIDA + INSETICIDA", Observacao = "Tratado com dose de bula" };
                var lote = new TAB_ProdutosLotesDetalhes { CodEmpresas = 3, CodProdutos = 40, Lote = "TA-01", Safra = "2026", Categoria = "C1" };
                db.Set<TAB_SementesTratamentos>().Add(tratamento);
                db.Set<TAB_ProdutosLotesDetalhes>().Add(lote);
                db.SaveChanges();
                codLote = lote.Cod;
                // The term code is offset from the new lot's Cod, so each run gets a code that no
                // earlier run used in the shared table.
                codTermo = 9100 + lote.Cod;
                db.Set<TAB_SementesTermoAditivoLotes>().Add(new TAB_SementesTermoAditivoLotes { CodTermoAditivo = codTermo, CodLote = lote.Cod, NumeroEmbalagensOriginal = 100, PesoEmbalagemOriginal = 40m,
                    NumeroEmbalagensNovo = 200, PesoEmbalagemNovo = 20m, DataTratamento = new DateTime(2026, 4, 1), CodSementesTratamentos = tratamento.Cod });
                db.SaveChanges();
            }

            // Saved before the request is opened, because opening it swaps the configuration;
            // restored in finally.
            var configuracao = RequisicaoWeb.GuardaConfiguracao();
            // A request with a session, where the grid keeps the lots it selects.
            RequisicaoWeb.AbrirComSessao("termoaditivo", "TermoAditivo.aspx");
            try
            {
                List<RegrasDeNegocio.Sementes.TermoAditivo.Entidades.MV_Lotes> selecionados;
                using (var db = Abrir())
                {
                    // User and company on the context, which the grid reads from the context.
                    db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 3 };
                    // A bare Page, passed by ref as the grid's constructor requires.
                    var pagina = new System.Web.UI.Page();
                    // The saved lots go through the session only, not through the grid (Mono's GridView
                    // lacks the custom paging the ERP's grid sets).
                    var grade = new GridTermoAditivo(null, ref pagina, db);
                    // Loads the term's saved lots into the session; FiltraLotesSessao then returns
                    // them as selected.
                    grade.PesquisaLotesGravados(codTermo);
                    selecionados = grade.FiltraLotesSessao();
                }

                var lote = Assert.Single(selecionados);
                Assert.Equal(codLote, lote.Cod);
                Assert.Equal("TA-01", lote.DescricaoLote);
                // 200 packages of 20 come from the term row, not from the lot's own record.
                Assert.Equal(200, lote.NumeroEmbalagensNovo);
                Assert.Equal(20m, lote.PesoEmbalagemNovo);
                // The observation comes from the treatment linked by CodSementesTratamentos, not
                // from the treatment's description.
                Assert.Equal("Tratado com dose de bula", lote.ObservacaoTratamento);
            }
            finally
            {
                // HttpContext.Current is cleared before the configuration is restored, so later
                // tests run without this request.
                System.Web.HttpContext.Current = null;
                configuracao();
            }
        }

        /// <summary>
        /// The portal import's pesticide step on a product that holds an emergency sheet, the
        /// portal sending none: nothing is saved yet (a later step may fail), so the stored sheet's
        /// file is still there.
        /// </summary>
        [Fact]
        public void FichaDeEmergenciaGuardadaNaoSaiAntesDeAImportacaoDoPortalSerGravada()
        {
            // Saved before any request is opened, because opening one swaps the configuration;
            // restored in finally.
            var configuracao = RequisicaoWeb.GuardaConfiguracao();
            // Sets up the temporary application folder and the hosting data; the context it
            // creates is replaced on the next line.
            RequisicaoWeb.Abrir("agrotoxicos", "Produtos.aspx", new System.IO.StringWriter());
            // The context on PaginaEmPasta places the page under /Cadastros, so "../" paths
            // resolve inside the site's folder.
            System.Web.HttpContext.Current = new System.Web.HttpContext(new PaginaEmPasta());
            try
            {
                using (var db = Abrir())
                {
                    // CodigoCliente 42 selects the client's folder through PathCliente on the
                    // lines below.
                    db.SessionUser = new SessionUser { Cod = 1, CodigoCliente = 42 };
                    var produto = new TAB_Produtos { Descricao = "FUNGICIDA COM FICHA" };
                    db.Set<TAB_Produtos>().Add(produto);
                    db.SaveChanges();
                    // The pesticide row shares the product's Cod as its key and names the stored
                    // emergency sheet file.
                    db.Set<TAB_ProdutosAgrotoxicos>().Add(new TAB_ProdutosAgrotoxicos { Cod = produto.Cod, ArquivoFichaEmergencia = "ficha.pdf" });
                    db.SaveChanges();
                    // MapPath resolves the product's sheet folder under the temporary application
                    // folder, and the file is written there so its presence can be checked
                    // afterwards.
                    string arquivo = System.Web.HttpContext.Current.Request.MapPath(new Jalritor.Util.UI.PathCliente(42).ProdutoAgrotoxicoFichaEmergenciaFolder(produto.Cod)) + "ficha.pdf";
                    System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(arquivo));
                    System.IO.File.WriteAllText(arquivo, "ficha");

                    // An empty portal Produto sends no sheet; the private step is invoked by
                    // reflection, and the stored file must still exist afterwards.
                    typeof(RegrasDeNegocio.IntegracaoAgrotoxicosPortal.Receitas).GetMethod("AtualizaProdutoAgrotoxico", BindingFlags.Instance | BindingFlags.NonPublic)
                        .Invoke(new RegrasDeNegocio.IntegracaoAgrotoxicosPortal.Receitas(db), new object[] { produto.Cod, new Jalritor.Util.AppPortal.Agrotoxico.Entidades.Produto() });

                    Assert.True(System.IO.File.Exists(arquivo));
                }
            }
            finally
            {
                // Clears the request before restoring the configuration.
                System.Web.HttpContext.Current = null;
                configuracao();
            }
        }

        /// <summary>
        /// A page in a folder of the site, whose "../" paths stay inside it (Mono's
        /// SimpleWorkerRequest takes what follows a page's first '/' for path info).
        /// </summary>
        private class PaginaEmPasta : System.Web.Hosting.SimpleWorkerRequest
        {
            public PaginaEmPasta() : base("Produtos.aspx", "", new System.IO.StringWriter()) { }
            /// <summary>
            /// Only the file path is overridden, giving the request a folder; the page name passed
            /// to the base constructor is kept for everything else.
            /// </summary>
            public override string GetFilePath() => "/Cadastros/Produtos.aspx";
        }
    }
}
