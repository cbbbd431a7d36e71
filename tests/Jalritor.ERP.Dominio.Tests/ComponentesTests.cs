/*
 * Runs the report generator, filter, indicator, routine-log and combo-box rules against a real SQL
 * Server database reached through the class fixture's connection string. The constructor creates
 * the database if it is missing, then creates each listed table from the Entity Framework store
 * metadata, so every test works on shared tables that nothing here empties. Each test writes
 * through one context from Abrir and then acts or asserts through fresh contexts, so results are
 * read back from the database and not from a context's tracked objects. Tests keep their rows
 * apart with distinct session users, titles or random keys. Tests that need a web request install
 * one through RequisicaoWeb and always clear it and restore the saved configuration in a finally
 * block.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Core.Metadata.Edm;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Web;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Versoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Versoes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.RepositorioMetasAgrupamentos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.RepositorioMetasAgrupamentos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.NaturezaOperacaoGeradorRelatorios;
using Jalritor.ERP.Dominio.RegrasDeNegocio.NaturezaOperacaoGeradorRelatorios.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The report generator's configurations and versions, the combo box fillers and the grid
    /// exports on the context over the SQL Server stand-in.
    /// </summary>
    public class ComponentesTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// Used both in CREATE DATABASE and in ConnectionString(Banco), so the contexts from Abrir
        /// open this database and not the server's default one.
        /// </summary>
        private const string Banco = "ERPComponentes";

        private readonly SqlServerStub _servidor;

        /// <summary>
        /// xUnit builds a new instance for every test while sharing one fixture, so this runs
        /// before each test; the IF NOT EXISTS and OBJECT_ID guards make the repeated creation
        /// harmless.
        /// </summary>
        public ComponentesTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            // Only the side effects of opening this context matter; the instance is disposed at
            // once.
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // This connection names no database, which is why it can run CREATE DATABASE
                // before Banco exists.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = '" + Banco + "') CREATE DATABASE " + Banco, master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // Only these tables are created, so any rule under test that touches another table
                // fails here. Their order does not matter because CriarTabela declares primary
                // keys only and no foreign keys.
                foreach (var tabela in new[] { typeof(TAB_GeradorRelatorios), typeof(TAB_GeradorRelatoriosVersoes), typeof(TAB_GeradorRelatoriosSQLs),
                    typeof(TAB_GeradorRelatoriosArquivos), typeof(TAB_GeradorRelatoriosArquivosSQLs), typeof(TAB_FiltrosParametrosPersonalizados),
                    typeof(TAB_FiltrosParametrosPersonalizadosItens), typeof(TAB_NaturezaOperacaoGeradorRelatorios), typeof(TAB_Menu),
                    typeof(TAB_UsuariosAcessos), typeof(TAB_RotinasAutomaticasLog), typeof(TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros), typeof(TAB_Condicoes), typeof(TAB_CondicoesEmpresas), typeof(TAB_UsuariosCondicoes), typeof(TAB_UsuariosEmpresas), typeof(TAB_UsuariosGruposUsuarios), typeof(TAB_IndicadoresNewRepositorioMetas), typeof(TAB_IndicadoresNewRepositorioMetasAgrupamentos), typeof(Jalritor.ERP.Dominio.Repositorio.ModelAuditoria.TAB_Auditoria) })
                    CriarTabela(db, tabela);
            }
        }

        /// <summary>
        /// Every call returns a new context on Banco whose SessionUser.Cod is the given user,
        /// defaulting to 1. The rules record this user as owner or creator; the first test expects
        /// CodUsuarios 1 for that reason.
        /// </summary>
        private DataBaseEntities Abrir(int codUsuario = 1)
        {
            var db = new DataBaseEntities(_servidor.ConnectionString(Banco));
            db.SessionUser = new SessionUser { Cod = codUsuario };
            return db;
        }

        /// <summary>
        /// Builds a configuration model holding one embedded version numbered 1 with the given
        /// status. CodMenuTipos 3 and NovaTelaMenu are what produce the menu checked in the first
        /// test, and Texto "Primeira" is what the copy test expects to be carried over.
        /// </summary>
        private static MV_Configuracoes NovaConfiguracao(string titulo, StatusVersaoGeradorRelatorios status) => new MV_Configuracoes
        {
            Titulo = titulo,
            Descricao = "Vendas do mês por vendedor",
            CodMenuTipos = 3,
            Finalidade = GeradorRelatoriosFinalidade.NovaTelaMenu,
            PaginasPorFolha = 1,
            QuantidadeDeVias = 1,
            Versao = new TAB_GeradorRelatoriosVersoes { Versao = 1, Status = status, CodUsuariosCriacao = 1, DataCriacao = new DateTime(2024, 5, 2), Texto = "Primeira" }
        };

        [Fact]
        public void ConfiguracaoGravadaComVersaoEmProducaoGanhaSeuMenu()
        {
            int cod;
            using (var db = Abrir())
                cod = new GravarConfiguracoes(db).Gravar(NovaConfiguracao("Vendas por Vendedor", StatusVersaoGeradorRelatorios.Producao), true).Cod;

            using (var db = Abrir())
            {
                var configuracao = db.TAB_GeradorRelatorios.Find(cod);
                Assert.Equal(1, configuracao.CodUsuarios);
                Assert.Equal(1, configuracao.TAB_GeradorRelatoriosVersoes.Single().Versao);

                // The menu row is keyed by the configuration's Cod plus 1000000: a configuration
                // with Cod 5 gets menu 1000005.
                var menu = db.TAB_Menu.Find(1000000 + cod);
                Assert.Equal("Vendas por Vendedor", menu.Descricao);
                Assert.Equal("Relatório Vendas por Vendedor", menu.ToolTipTop);
                // The menu page receives the configuration's Cod as TipoForm, so the menu opens
                // this specific report.
                Assert.Equal("RL_RelatoriosPersonalizados.aspx?TipoForm=" + cod, menu.PaginaChamar);
                Assert.Equal(3, menu.CodMenuTipo);
            }

            // A fresh context deletes, so the removal of the menu and versions below is done by
            // ExcluirConfiguracoes and not by objects tracked from the save.
            using (var db = Abrir())
                new ExcluirConfiguracoes(db).Excluir(cod);

            using (var db = Abrir())
            {
                Assert.Null(db.TAB_GeradorRelatorios.Find(cod));
                Assert.Null(db.TAB_Menu.Find(1000000 + cod));
                Assert.False(db.TAB_GeradorRelatoriosVersoes.Any(v => v.CodGeradorRelatorios == cod));
            }
        }

        [Fact]
        public void ImpressaoExportadaJuntaUmDocumentoPorCodigoEmCadaVia()
        {
            int codArquivo;
            // User 6 is used only here, so this configuration's rows are kept apart from other
            // tests' users.
            using (var db = Abrir(6))
            {
                var mv = NovaConfiguracao("Pedido", StatusVersaoGeradorRelatorios.Producao);
                mv.Finalidade = GeradorRelatoriosFinalidade.TelaMenuExistente;
                mv.TelaMenu = GeradorRelatoriosTelaMenu.Pedido;
                mv.GerarUmCodigoPorDocumento = true;
                mv.QuantidadeDeVias = 2;
                // Gravar returns the stored configuration entity, still tracked by this context,
                // so its single version can receive child rows and be saved below.
                var versao = new GravarConfiguracoes(db).Gravar(mv, true).TAB_GeradorRelatoriosVersoes.Single();
                // The query reads TAB_Menu because that table exists in this database and is sure
                // to hold rows from the first test or earlier runs.
                versao.TAB_GeradorRelatoriosSQLs.Add(new TAB_GeradorRelatoriosSQLs { Nome = "Dados", SQLConsulta = "SELECT Cod, Descricao FROM TAB_Menu" });
                // The report file is the generator's own example layout, as the configuration screen offers it.
                var arquivo = new TAB_GeradorRelatoriosArquivos { Descricao = "Exemplo", ArquivoBytes = ExemploDeLayout() };
                versao.TAB_GeradorRelatoriosArquivos.Add(arquivo);
                // One save inserts the SQL and the file under the version; the file's generated
                // Cod is read after it.
                db.SaveChanges();
                codArquivo = arquivo.Cod;
            }

            using (var db = Abrir(6))
            {
                // RetornarBytes makes Imprimir hand back the PDF bytes, which the asserts below
                // read.
                var impressao = new Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades.MV_ImpressaoTela { ModoImpressao = ModoImpressao.Download, RetornarBytes = true };
                // Two document keys, 7 and 8; with GerarUmCodigoPorDocumento set, each key becomes
                // its own document.
                impressao.Chaves.AddRange(new[] { 7, 8 });
                var pdf = new GeradorRelatoriosImpressao(db).Imprimir(impressao, codArquivo, null);

                Assert.NotNull(pdf);
                // Two keys times two copies (QuantidadeDeVias 2) gives the expected 4 pages, one
                // per document in each copy.
                Assert.Equal(4, new iTextSharp.text.pdf.PdfReader(pdf).NumberOfPages);
            }
        }

        private static byte[] ExemploDeLayout()
        {
            // Type.GetType returns null when the name is not found, so a renamed resource type
            // surfaces as a NullReferenceException on the next line.
            var tipo = typeof(GravarConfiguracoes).Assembly.GetType("Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos.Rec_RelatorioPersonalizadoPadrao");
            // Reads a non-public static property, hence the Static | NonPublic flags; GetValue
            // takes null because there is no instance.
            return (byte[])tipo.GetProperty("RL_RelatorioPersonalizadoPadrao", System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.NonPublic).GetValue(null);
        }

        [Fact]
        public void ConfiguracaoExportadaLevaSoOsItensDosFiltrosDaSuaVersao()
        {
            int codVersao;
            using (var db = Abrir())
            {
                TAB_GeradorRelatoriosVersoes versao = null;
                // Two configurations get a filter with the same name but different item text and
                // values (11 and 13, the lengths of the two labels); the loop leaves versao
                // pointing at the second one.
                foreach (var safra in new[] { "SAFRA VERAO", "SAFRA INVERNO" })
                {
                    versao = new GravarConfiguracoes(db).Gravar(NovaConfiguracao("Colheita " + safra, StatusVersaoGeradorRelatorios.Producao), true).TAB_GeradorRelatoriosVersoes.Single();
                    var filtro = new TAB_FiltrosParametrosPersonalizados { Nome = "$FiltroSafra()", Descricao = "Safra", Ordem = 1, Componente = ComponenteFiltrosParametros.Lista };
                    filtro.TAB_FiltrosParametrosPersonalizadosItens.Add(new TAB_FiltrosParametrosPersonalizadosItens { Descricao = safra, Valor = safra.Length.ToString() });
                    versao.TAB_FiltrosParametrosPersonalizados.Add(filtro);
                    db.SaveChanges();
                }
                // Only the SAFRA INVERNO version is exported, so its item must appear and the
                // other configuration's item must not.
                codVersao = versao.Cod;
            }

            // GuardaConfiguracao returns a delegate that puts the saved configuration back; the
            // finally block calls it.
            var configuracao = RequisicaoWeb.GuardaConfiguracao();
            // The returned session lets the test read what the exporter stored, at index 0 below.
            var sessao = RequisicaoWeb.AbrirComSessao("componentes", "Relatorio.aspx");
            HttpContext.Current.Handler = new System.Web.UI.Page();
            try
            {
                using (var db = Abrir())
                    new Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.ImportacaoExportacao.Exportar(db).ExportarConfiguracao(codVersao);

                // The file waits in the session for the download page.
                string arquivo = System.Text.Encoding.UTF8.GetString((byte[])sessao[0]);
                Assert.Contains("SAFRA INVERNO", arquivo);
                Assert.DoesNotContain("SAFRA VERAO", arquivo);
            }
            finally
            {
                // Clears the fake request before restoring the configuration so no later test runs
                // with this HttpContext.
                HttpContext.Current = null;
                configuracao();
            }
        }

        [Fact]
        public void RelatorioDeTelaExistenteSemTelaNaoEGravado()
        {
            // The status is Edicao, so only the missing TelaMenu can cause the refusal asserted
            // below.
            var mv = NovaConfiguracao("Ficha", StatusVersaoGeradorRelatorios.Edicao);
            mv.Finalidade = GeradorRelatoriosFinalidade.TelaMenuExistente;

            using (var db = Abrir())
            {
                // TelaMenuExistente is set but TelaMenu is left unset, which Gravar rejects with a
                // RegraDeNegocioException carrying this message.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new GravarConfiguracoes(db).Gravar(mv, true));
                Assert.Contains("Tela/menu existente não informada.", erro.Message);
            }
        }

        [Fact]
        public void VersaoPostaEmProducaoRegistraOMenuDoRelatorio()
        {
            int cod, codVersao;
            using (var db = Abrir())
            {
                var configuracao = new GravarConfiguracoes(db).Gravar(NovaConfiguracao("Fretes", StatusVersaoGeradorRelatorios.Edicao), true);
                cod = configuracao.Cod;
                codVersao = configuracao.TAB_GeradorRelatoriosVersoes.Single().Cod;
            }
            using (var db = Abrir())
                Assert.Null(db.TAB_Menu.Find(1000000 + cod));

            using (var db = Abrir())
                new GravarVersoes(db).Gravar(new MV_Versoes { Cod = codVersao, CodGeradorRelatorios = cod, Status = StatusVersaoGeradorRelatorios.Producao }, true);

            using (var db = Abrir())
            {
                Assert.Equal(StatusVersaoGeradorRelatorios.Producao, db.TAB_GeradorRelatoriosVersoes.Find(codVersao).Status);
                // The ToolTipTop is "Relatório " followed by the configuration title, as in the
                // first test.
                Assert.Equal("Relatório Fretes", db.TAB_Menu.Find(1000000 + cod).ToolTipTop);
            }
        }

        [Fact]
        public void FiltrosDaVersaoEmEdicaoExcluidosComSeusItensEOsDaProducaoNao()
        {
            int codEdicao, codProducao;
            using (var db = Abrir())
            {
                // Versions of no report, of a user of their own, so no other test's new report adopts them.
                var edicao = new TAB_GeradorRelatoriosVersoes { Versao = 1, Status = StatusVersaoGeradorRelatorios.Edicao, CodUsuariosCriacao = 4, DataCriacao = DateTime.Now };
                // Both versions get an identical filter with one item, so the only difference
                // between the two deletions is the version status.
                var producao = new TAB_GeradorRelatoriosVersoes { Versao = 2, Status = StatusVersaoGeradorRelatorios.Producao, CodUsuariosCriacao = 4, DataCriacao = DateTime.Now };
                foreach (var versao in new[] { edicao, producao })
                {
                    var filtro = new TAB_FiltrosParametrosPersonalizados { Nome = "$FiltroSafra()", Descricao = "Safra", Ordem = 1, Componente = ComponenteFiltrosParametros.Lista };
                    filtro.TAB_FiltrosParametrosPersonalizadosItens.Add(new TAB_FiltrosParametrosPersonalizadosItens { Descricao = "2024/25", Valor = "24" });
                    versao.TAB_FiltrosParametrosPersonalizados.Add(filtro);
                }
                db.TAB_GeradorRelatoriosVersoes.AddRange(new[] { edicao, producao });
                db.SaveChanges();
                codEdicao = edicao.Cod;
                codProducao = producao.Cod;
            }

            using (var db = Abrir())
                new ExcluirFiltrosParametros(db).ExcluirTodos(codEdicao, OrigemFiltrosParametros.GeradorRelatorios, true);
            using (var db = Abrir())
            {
                // The same call on the Producao version is refused, with "[Em Produção]" in the
                // message.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new ExcluirFiltrosParametros(db).ExcluirTodos(codProducao, OrigemFiltrosParametros.GeradorRelatorios, true));
                Assert.Contains("[Em Produção]", erro.Message);
            }

            using (var db = Abrir())
            {
                Assert.False(db.TAB_FiltrosParametrosPersonalizados.Any(f => f.CodGeradorRelatoriosVersoes == codEdicao));
                // Items are matched through their filter's version, since item rows store no
                // version key of their own.
                Assert.False(db.TAB_FiltrosParametrosPersonalizadosItens.Any(i => i.Valor == "24" && i.TAB_FiltrosParametrosPersonalizados.CodGeradorRelatoriosVersoes == codEdicao));
                // After the refusal the production version still has its one filter.
                Assert.Equal(1, db.TAB_FiltrosParametrosPersonalizados.Count(f => f.CodGeradorRelatoriosVersoes == codProducao));
            }
        }

        [Fact]
        public void ParametroCarregadoParaEdicaoEGravadoDeNovoGuardaSuasMarcas()
        {
            int cod;
            // User 4 owns the parameter, matching CodUsuarios, and every context here opens as
            // that user.
            using (var db = Abrir(4))
            {
                var parametro = new TAB_FiltrosParametrosPersonalizados { TipoRegistro = TipoRegistroFiltrosParametros.Parametro, TipoParametro = TipoParametroFiltrosParametros.ParametroRelatorio, Nome = "#SafraAtual()", Descricao = "Safra atual", Ordem = 1, CodUsuarios = 4,
                    Obrigatorio = true, SolicitarParametroEmTela = SolicitarParametroEmTela.Nao, ConsultaSQLParametro = "SELECT 24", CarregarInscricoesCliente = true, CarregarGrupoEconomicoCliente = true };
                db.TAB_FiltrosParametrosPersonalizados.Add(parametro);
                db.SaveChanges();
                cod = parametro.Cod;
            }

            using (var db = Abrir(4))
            {
                var pesquisa = new PesquisarFiltrosParametros(db);
                // Pesquisar loads the row by Cod and RetornaFiltrosParametros turns it into the
                // model that the screen edits.
                var mv = pesquisa.RetornaFiltrosParametros(pesquisa.Pesquisar(cod, OrigemFiltrosParametros.GeradorRelatorios));
                // Edit is set so Gravar treats the model as the existing row; the asserts read the
                // same Cod afterwards.
                mv.Edit = true;
                new GravarFiltrosParametros(db).Gravar(mv, true);
            }

            using (var db = Abrir(4))
            {
                var parametro = db.TAB_FiltrosParametrosPersonalizados.Find(cod);
                Assert.True(parametro.Obrigatorio);
                Assert.Equal(SolicitarParametroEmTela.Nao, parametro.SolicitarParametroEmTela);
                Assert.Equal("SELECT 24", parametro.ConsultaSQLParametro);
                Assert.True(parametro.CarregarInscricoesCliente);
                Assert.True(parametro.CarregarGrupoEconomicoCliente);
            }
        }

        [Fact]
        public void FiltroDeVersaoEmProducaoRecusadoMantemSeuValorNasRotinasDeEnvio()
        {
            int codFiltro;
            using (var db = Abrir())
            {
                var producao = new TAB_GeradorRelatoriosVersoes { Versao = 3, Status = StatusVersaoGeradorRelatorios.Producao, CodUsuariosCriacao = 4, DataCriacao = DateTime.Now };
                var filtro = new TAB_FiltrosParametrosPersonalizados { Nome = "$FiltroSafra()", Descricao = "Safra", Ordem = 1, Componente = ComponenteFiltrosParametros.Lista };
                producao.TAB_FiltrosParametrosPersonalizados.Add(filtro);
                db.TAB_GeradorRelatoriosVersoes.Add(producao);
                db.SaveChanges();
                codFiltro = filtro.Cod;
                // A report mailing routine sends the report with this filter set to 24.
                db.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros.Add(new TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros { CodRotinasAutomaticasEnvioRelatorios = 9, CodFiltrosParametrosPersonalizados = codFiltro, Valor = "24" });
                db.SaveChanges();
            }

            using (var db = Abrir())
                Assert.Throws<RegraDeNegocioException>(() => new ExcluirFiltrosParametros(db).Excluir(codFiltro));

            using (var db = Abrir())
                Assert.Equal("24", db.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros.Single(v => v.CodFiltrosParametrosPersonalizados == codFiltro).Valor);
        }

        [Fact]
        public void FiltroDeProdutosDoCRMPesquisaCadaProdutoEVazioNaoFiltra()
        {
            using (var db = Abrir())
            {
                var filtros = new FiltrosParametrosPersonalizados(db);
                // The value is a comma-separated list of product codes; Opcional allows the empty
                // case checked after it.
                var produtos = new MV_ValoresComponentes { Descricao = "Produto", Componente = ComponenteFiltrosParametros.ListaCRMProdutos, Opcional = true, Valor = "3,7" };

                // "3,7" is split on the comma and each code is quoted inside an IN list after the
                // given column, ending in one trailing space.
                Assert.Equal("p.CodProdutosCRM in ( '3','7' ) ", filtros.RetornaFiltroPersonalizado("p.CodProdutosCRM", produtos));
                produtos.Valor = "";
                // An empty value yields "1 = 1 ", a condition true for every row, so an unfilled
                // optional filter does not restrict the query.
                Assert.Equal("1 = 1 ", filtros.RetornaFiltroPersonalizado("p.CodProdutosCRM", produtos));
            }
        }

        [Fact]
        public void VersaoDeProducaoCopiadaComSeusSQLsArquivosEFiltros()
        {
            int cod;
            using (var db = Abrir())
            {
                var configuracao = new GravarConfiguracoes(db).Gravar(NovaConfiguracao("Estoque", StatusVersaoGeradorRelatorios.Producao), true);
                cod = configuracao.Cod;
                var producao = configuracao.TAB_GeradorRelatoriosVersoes.Single();
                var sql = new TAB_GeradorRelatoriosSQLs { Nome = "Produtos", SQLConsulta = "SELECT Cod FROM TAB_Produtos" };
                var arquivo = new TAB_GeradorRelatoriosArquivos { Descricao = "Layout", ArquivoBytes = new byte[] { 1, 2, 3 } };
                producao.TAB_GeradorRelatoriosSQLs.Add(sql);
                producao.TAB_GeradorRelatoriosArquivos.Add(arquivo);
                var filtro = new TAB_FiltrosParametrosPersonalizados { Nome = "$FiltroGrupo()", Descricao = "Grupo", Ordem = 1, Componente = ComponenteFiltrosParametros.Lista };
                filtro.TAB_FiltrosParametrosPersonalizadosItens.Add(new TAB_FiltrosParametrosPersonalizadosItens { Descricao = "Grãos", Valor = "7" });
                producao.TAB_FiltrosParametrosPersonalizados.Add(filtro);
                db.SaveChanges();
                // The link row needs the generated Cod of both the SQL and the file, so it is
                // added only after the first save.
                db.TAB_GeradorRelatoriosArquivosSQLs.Add(new TAB_GeradorRelatoriosArquivosSQLs { CodGeradorRelatoriosSQLs = sql.Cod, CodGeradorRelatoriosArquivos = arquivo.Cod });
                db.SaveChanges();
            }

            int codCopia;
            using (var db = Abrir())
                codCopia = new CopiarVersao(db).CopiarVersaoProducao(new MV_Versoes { CodGeradorRelatorios = cod }, false).Cod;

            using (var db = Abrir())
            {
                var copia = db.TAB_GeradorRelatoriosVersoes.Find(codCopia);
                Assert.Equal(cod, copia.CodGeradorRelatorios);
                // The copy is numbered after the production version: version 1 is copied into
                // version 2, and it starts in Edicao.
                Assert.Equal(2, copia.Versao);
                Assert.Equal(StatusVersaoGeradorRelatorios.Edicao, copia.Status);
                Assert.Equal("Primeira", copia.Texto);

                var sql = copia.TAB_GeradorRelatoriosSQLs.Single();
                Assert.Equal("SELECT Cod FROM TAB_Produtos", sql.SQLConsulta);
                var arquivo = copia.TAB_GeradorRelatoriosArquivos.Single();
                Assert.Equal(new byte[] { 1, 2, 3 }, arquivo.ArquivoBytes);
                // The link is recreated between the copy's own SQL and file, not pointed back at
                // the production rows.
                Assert.True(db.TAB_GeradorRelatoriosArquivosSQLs.Any(l => l.CodGeradorRelatoriosSQLs == sql.Cod && l.CodGeradorRelatoriosArquivos == arquivo.Cod));
                Assert.Equal("7", copia.TAB_FiltrosParametrosPersonalizados.Single().TAB_FiltrosParametrosPersonalizadosItens.Single().Valor);

                // The production version keeps its own rows.
                Assert.Equal(2, db.TAB_GeradorRelatoriosSQLs.Count(s => s.TAB_GeradorRelatoriosVersoes.CodGeradorRelatorios == cod));
            }
        }

        [Fact]
        public void CopiaPendenteFicaComOUsuarioSemRelatorio()
        {
            // Another user, whose pending version no other test's new report adopts.
            int cod;
            // User 2 is used only in this test, so its pending versions are not taken by other
            // tests' reports.
            using (var db = Abrir(2))
                cod = new GravarConfiguracoes(db).Gravar(NovaConfiguracao("Compras", StatusVersaoGeradorRelatorios.Producao), true).Cod;

            using (var db = Abrir(2))
            {
                // With true, the copy is left without a configuration, keeps the Texto given in
                // the model and is listed among the user's pending versions.
                var copia = new CopiarVersao(db).CopiarVersaoProducao(new MV_Versoes { CodGeradorRelatorios = cod, Texto = "Ajuste" }, true);
                Assert.Null(copia.CodGeradorRelatorios);
                Assert.Equal("Ajuste", copia.Texto);
                Assert.Contains(new PesquisarVersao(db).PesquisarVersoesPendentesUsuario(2), v => v.Cod == copia.Cod);
            }
        }

        [Fact]
        public void RelatoriosDaNaturezaSoSaoTrocadosQuandoOChamadorGrava()
        {
            // A random nature-of-operation code between 1000 and 999999, because the table is
            // never emptied and earlier runs' rows would otherwise collide.
            int codNatureza = new Random().Next(1000, 1000000);
            using (var db = Abrir())
            {
                db.TAB_NaturezaOperacaoGeradorRelatorios.Add(new TAB_NaturezaOperacaoGeradorRelatorios { CodNaturezaOperacao = codNatureza, CodGeradorRelatorio = 1 });
                db.SaveChanges();
            }

            using (var db = Abrir())
                new GravarNaturezaOperacaoGeradorRelatorios(db).Gravar(new MV_NaturezaOperacaoGeradorRelatorios { CodNaturezaOperacao = codNatureza, CodGeradorRelatorios = new List<int> { 2 } }, false);

            using (var db = Abrir())
                Assert.Equal(new[] { 1 }, db.TAB_NaturezaOperacaoGeradorRelatorios.Where(x => x.CodNaturezaOperacao == codNatureza).Select(x => x.CodGeradorRelatorio).ToArray());
        }

        [Fact]
        public void AgrupamentoDoRepositorioDeMetasLidoPeloEnumeradoDaSuaFonte()
        {
            int codRepositorio;
            using (var db = Abrir())
            {
                var repositorio = new TAB_IndicadoresNewRepositorioMetas();
                db.TAB_IndicadoresNewRepositorioMetas.Add(repositorio);
                db.SaveChanges();
                codRepositorio = repositorio.Cod;

                // TipoAgrupamento is stored as the integer of an AgrupamentoIndicadorNotas member;
                // which enumeration it is read with depends on FonteDados.
                var mv = new MV_RepositorioMetasAgrupamentos { CodIndicadoresNewRepositorioMetas = codRepositorio, FonteDados = FonteDados.NotasValor, TipoAgrupamento = (int)AgrupamentoIndicadorNotas.DataEmissaoMes };
                new GravarRepositorioMetasAgrupamentos(db).Gravar(mv, FonteDados.NotasValor);
                // Saving the same grouping again for the same repository is refused.
                Assert.Throws<RegraDeNegocioException>(() => new GravarRepositorioMetasAgrupamentos(db).Gravar(mv, FonteDados.NotasValor));
            }

            using (var db = Abrir())
            {
                // Single proves the refused second save added nothing.
                var agrupamento = new ConsultarRepositorioMetasAgrupamentos(db).CarregarDados(codRepositorio).Single();
                Assert.Equal(FonteDados.NotasValor, agrupamento.FonteDados);
                // The description comes from reading the stored integer as an
                // AgrupamentoIndicadorNotas member, because the source is NotasValor.
                Assert.Equal("Data de Emissão - Mês", agrupamento.Descricao);
            }
        }

        [Fact]
        public void FalhaDeRotinaFicaNoLogMesmoSemAviso()
        {
            using (var db = Abrir())
                new TratarFalhaRotinasAutomaticas(db).TratarFalha(new MV_AvisoFalha
                {
                    RotinaRotinasAutomaticasLog = RotinaRotinasAutomaticas.AlertaFinanceiro,
                    ErroFalhaExecucaoRotinasAutomaticas = "Falha ao ler os títulos vencidos",
                    NaoEnviarAvisoFalha = true,
                    EnviarMensagemFalha = true,
                    CodUsuariosMensagemFalha = 2
                });

            using (var db = Abrir())
            {
                // The log row is found by its Descricao, which holds the error text passed in.
                var log = db.TAB_RotinasAutomaticasLog.Single(l => l.Descricao == "Falha ao ler os títulos vencidos");
                Assert.Equal(RotinaRotinasAutomaticas.AlertaFinanceiro, log.Rotina);
            }
        }

        [Fact]
        public void GridExportadoParaExcelComSeusCabecalhosELinhas()
        {
            var configuracao = RequisicaoWeb.GuardaConfiguracao();
            var saida = new StringWriter();
            // The writer captures the response, so the exported file can be read from saida after
            // Imprimir.
            RequisicaoWeb.Abrir("componentes", "Relatorio.aspx", saida);
            try
            {
                var grid = new Jalritor.Util.UI.Controls.RadGrid();
                grid.Columns.Add(new Telerik.Web.UI.GridBoundColumn { HeaderText = "Número", DataField = "Numero", UniqueName = "Numero" });
                grid.Columns.Add(new Telerik.Web.UI.GridBoundColumn { HeaderText = "Cliente", DataField = "Cliente", UniqueName = "Cliente" });
                // The grid is bound to an in-memory list; the column DataField names match its
                // anonymous type's properties.
                grid.DataSource = new[] { new { Numero = 101, Cliente = "Agropecuária Sul" }, new { Numero = 102, Cliente = "Cerealista Norte" } }.ToList();

                // The exporter works on its own copy of the grid, exposed as exportar.RadGrid and
                // compared with the page's grid below.
                var exportar = new RadGridExportar(grid, new Jalritor.Util.UI.Controls.Page());
                exportar.Imprimir("Notas Fiscais", ModoImpressao.Excel);

                // The title "Notas Fiscais" becomes the file name with its space replaced by an
                // underscore.
                Assert.Equal("Notas_Fiscais", exportar.RadGrid.ExportSettings.FileName);
                string arquivo = saida.ToString();
                Assert.Contains(">Cliente</th>", arquivo);
                Assert.Contains(">Cerealista Norte</td>", arquivo);
                Assert.Contains(">102</td>", arquivo);
                // The grid's export handler sizes each column and wraps its cells.
                Assert.DoesNotContain("<col width=\"0\"/><col width=\"0\"/>", arquivo);
                Assert.Contains("vertical-align:top;white-space:normal;", arquivo);
                // The page's grid keeps its columns: the temporary one went to the copy only.
                Assert.Equal(2, grid.Columns.Count);
                // The copy has the two columns plus one added for the export, which is why the
                // counts differ by one.
                Assert.Equal(3, exportar.RadGrid.Columns.Count);
            }
            finally
            {
                HttpContext.Current = null;
                configuracao();
            }
        }

        [Fact]
        public void ArvoreAnaliticaExportadaParaExcel()
        {
            var configuracao = RequisicaoWeb.GuardaConfiguracao();
            var saida = new StringWriter();
            RequisicaoWeb.Abrir("componentes", "Relatorio.aspx", saida);
            try
            {
                var arvore = new Jalritor.Util.UI.Controls.RadTreeList();
                arvore.Columns.Add(new Telerik.Web.UI.TreeListColumn { HeaderText = "Produto", DataField = "Descricao", UniqueName = "Descricao" });
                // Saldo is hidden, so the analytic export must leave both its header and its
                // values out.
                arvore.Columns.Add(new Telerik.Web.UI.TreeListColumn { HeaderText = "Saldo", DataField = "Saldo", UniqueName = "Saldo", Visible = false });
                // The tree is bound to an in-memory list of two rows.
                arvore.DataSource = new[] { new { Cod = 1, Descricao = "Soja em grao", Saldo = 40 }, new { Cod = 2, Descricao = "Milho", Saldo = 12 } }.ToList();

                // The Analitica mode is what leads every item to be expanded for the export, as
                // the last assert checks.
                var exportar = new RadTreeListExportar(arvore, new Jalritor.Util.UI.Controls.Page(), RadTreeListExportar.TipoAnaliseExportacao.Analitica);
                exportar.Imprimir(RadTreeListExportar.TipoExportacao.Excel, "Estoque", false);

                string arquivo = saida.ToString();
                Assert.Contains(">Soja em grao</td>", arquivo);
                Assert.Contains(">Milho</td>", arquivo);
                Assert.DoesNotContain("Saldo", arquivo);
                // All expanded items mean child rows are written out and not hidden under
                // collapsed parents.
                Assert.True(exportar.RadTreeList.Items.All(i => i.Expanded));
            }
            finally
            {
                HttpContext.Current = null;
                configuracao();
            }
        }

        [Fact]
        public void ComboDeCondicoesTrazAsDaEmpresaMenosAsBloqueadasAoUsuario()
        {
            using (var db = Abrir(3))
            {
                // User 3 belongs to company 1, which makes a condition linked to company 1 visible
                // to them.
                db.TAB_UsuariosEmpresas.Add(new TAB_UsuariosEmpresas { CodUsuarios = 3, CodEmpresas = 1 });
                var semEmpresa = new TAB_Condicoes { Descricao = "A vista", Ativo = true };
                var daEmpresa = new TAB_Condicoes { Descricao = "30 dias", Ativo = true };
                var deOutraEmpresa = new TAB_Condicoes { Descricao = "60 dias", Ativo = true };
                // Five conditions cover each case: none linked to a company, linked to the user's
                // company, linked to another company, blocked for the user, and inactive.
                var bloqueada = new TAB_Condicoes { Descricao = "90 dias", Ativo = true };
                var inativa = new TAB_Condicoes { Descricao = "120 dias", Ativo = false };
                db.TAB_Condicoes.AddRange(new[] { semEmpresa, daEmpresa, deOutraEmpresa, bloqueada, inativa });
                db.SaveChanges();
                db.TAB_CondicoesEmpresas.Add(new TAB_CondicoesEmpresas { CodCondicoes = daEmpresa.Cod, CodEmpresas = 1 });
                db.TAB_CondicoesEmpresas.Add(new TAB_CondicoesEmpresas { CodCondicoes = deOutraEmpresa.Cod, CodEmpresas = 2 });
                // This row blocks the "90 dias" condition for user 3 alone.
                db.TAB_UsuariosCondicoes.Add(new TAB_UsuariosCondicoes { CodUsuarios = 3, CodCondicoes = bloqueada.Cod });
                db.SaveChanges();
            }

            using (var db = Abrir(3))
            {
                var combo = new Telerik.Web.UI.RadComboBox();
                new RadComboBox(db).MontaComboBoxCondicoes(combo);

                // Only the unlinked condition and the user's company's condition remain; they are
                // sorted because the combo's own order is not asserted.
                Assert.Equal(new[] { "30 dias", "A vista" }, combo.Items.Select(i => i.Text).OrderBy(t => t).ToArray());
                // The first item comes preselected.
                Assert.Equal(0, combo.SelectedIndex);
            }
        }

        [Fact]
        public void FiltroDeOpcaoEmConsultaComTralhaFiltraPeloValorEscolhido()
        {
            // The routine is never saved; Cod 71 only has to match the filter values stored below,
            // and its file supplies the version through navigation properties set later.
            var rotina = new TAB_RotinasAutomaticasEnvioRelatorios { Cod = 71, TAB_GeradorRelatoriosArquivos = new TAB_GeradorRelatoriosArquivos() };
            using (var db = Abrir())
            {
                var configuracao = new GravarConfiguracoes(db).Gravar(NovaConfiguracao("Vendas por Safra", StatusVersaoGeradorRelatorios.Producao), true);
                var versao = configuracao.TAB_GeradorRelatoriosVersoes.Single();
                // The query names the filter "#titulo()", which the generator replaces with the
                // routine's stored value.
                versao.TAB_GeradorRelatoriosSQLs.Add(new TAB_GeradorRelatoriosSQLs { Nome = "Dados", SQLConsulta = "SELECT Titulo FROM TAB_GeradorRelatorios WHERE Titulo = #titulo()" });
                var filtro = new TAB_FiltrosParametrosPersonalizados { Nome = "#titulo()", Descricao = "Título", Ordem = 1, Componente = ComponenteFiltrosParametros.RadioButton, TipoRegistro = TipoRegistroFiltrosParametros.Filtro };
                versao.TAB_FiltrosParametrosPersonalizados.Add(filtro);
                db.SaveChanges();
                // The value stored for routine 71 is this report's own title, so the query finds
                // exactly that row.
                db.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros.Add(new TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros { CodRotinasAutomaticasEnvioRelatorios = 71, CodFiltrosParametrosPersonalizados = filtro.Cod, Valor = "Vendas por Safra" });
                db.SaveChanges();
                rotina.TAB_GeradorRelatoriosArquivos.CodGeradorRelatoriosVersoes = versao.Cod;
                // An in-memory version object gives the routine the configuration key, alongside
                // the real version key set above.
                rotina.TAB_GeradorRelatoriosArquivos.TAB_GeradorRelatoriosVersoes = new TAB_GeradorRelatoriosVersoes { CodGeradorRelatorios = configuracao.Cod };
            }

            using (var db = Abrir())
                Assert.Contains("Vendas por Safra", System.Text.Encoding.UTF8.GetString(new GeradorRelatorios(db).GerarBytes(rotina, ModoImpressao.TXT)));
        }

        /// <summary>
        /// Creates one table for an entity type from the context's store metadata, unless a table
        /// of that name already exists.
        /// </summary>
        private static void CriarTabela(DataBaseEntities db, Type entidade)
        {
            var metadados = ((IObjectContextAdapter)db).ObjectContext.MetadataWorkspace;
            // Single throws when no store entity set, or more than one, matches by element type
            // name or table name.
            var conjunto = metadados.GetItems<EntityContainer>(DataSpace.SSpace).Single().BaseEntitySets.OfType<EntitySet>()
                .Single(s => s.ElementType.Name == entidade.Name || s.Table == entidade.Name);
            // Missing schema falls back to dbo and a missing table name to the entity set's name,
            // giving for example [dbo].[TAB_Menu].
            string tabela = "[" + (conjunto.Schema ?? "dbo") + "].[" + (conjunto.Table ?? conjunto.Name) + "]";
            // Composite keys keep their metadata order in the PRIMARY KEY clause.
            var chave = conjunto.ElementType.KeyMembers.Select(k => k.Name).ToList();

            var colunas = conjunto.ElementType.Properties.Select(p =>
            {
                string tipo = p.TypeName;
                // Store types already ending in (max) are kept; otherwise a MaxLength of 50 turns
                // nvarchar into nvarchar(50), IsMaxLength gives nvarchar(max), and a decimal
                // without facets becomes decimal(18,2).
                if (tipo.EndsWith("(max)")) { }
                else if (p.MaxLength.HasValue) tipo += "(" + p.MaxLength + ")";
                else if (p.IsMaxLength) tipo += "(max)";
                else if (tipo == "decimal" || tipo == "numeric") tipo += "(" + (p.Precision ?? 18) + "," + (p.Scale ?? 2) + ")";
                // Identity columns get IDENTITY(1,1) so the database generates the Cod values that
                // the tests read after SaveChanges.
                string identidade = p.IsStoreGeneratedIdentity ? " IDENTITY(1,1)" : "";
                return "[" + p.Name + "] " + tipo + identidade + (p.Nullable ? " NULL" : " NOT NULL");
            });

            // The OBJECT_ID guard keeps existing tables and their rows, which is why data persists
            // between tests.
            string sql = "IF OBJECT_ID('" + tabela + "') IS NULL CREATE TABLE " + tabela + " (" + string.Join(", ", colunas) +
                ", PRIMARY KEY (" + string.Join(", ", chave.Select(c => "[" + c + "]")) + "))";
            db.Database.ExecuteSqlCommand(sql);
        }
    }
}
