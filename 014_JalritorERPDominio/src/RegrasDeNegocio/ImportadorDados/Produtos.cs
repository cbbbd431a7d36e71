/*
 * Imports products from a semicolon-separated spreadsheet uploaded to a temporary folder, running
 * as a background job that reports progress into a progress bar keyed by session. ImportarArquivo
 * reads the file once to check it and to collect categories, brands, units and the price columns
 * in use. It can then wipe the product tables, and it creates the group tree, categories, brands
 * and units one by one through the second context. It then builds each product with its barcode,
 * suppliers, prices, stock entry and ICMS rows on the first context. New rows pile up in lists
 * that are handed in batches to background save tasks, which are awaited at the end. Tables are
 * reserved before any work and released in the finally block.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Web;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes.ProgressBar;
using Evvavex.Util;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Data.Entity;
using System.IO;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Alteracoes;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados
{
    /// <summary>
    /// Holds no state between imports beyond the contexts and repositories it creates itself, so
    /// CarregarVariaveis must run before any helper below touches db or db2.
    /// </summary>
    public class Produtos
    {
        #region Variaveis
        /// <summary>
        /// Main context for product rows, barcodes, prices, ICMS, suppliers and the wipe step.
        /// After each batch is handed to a save task, CarregarVariaveis replaces it with a fresh
        /// instance so the task keeps the old one to itself.
        /// </summary>
        private DataBaseEntities db;
        /// <summary>
        /// Second context for groups, categories, brands and units. Each of these is saved the
        /// moment it is created, so later lookups and GetNext calls in the same run see it as a
        /// stored row.
        /// </summary>
        private DataBaseEntities db2;
        /// <summary>
        /// These repositories are used only for GetNext to compute the next code. Their Context is
        /// assigned just before use: db2 for groups, categories and units, and db for suppliers.
        /// </summary>
        private RepositorioEF<TAB_ProdutosGrupos> repGrup;
        private RepositorioEF<TAB_Categorias> repCategoria;
        private RepositorioEF<TAB_ProdutosUnidades> repUnidMed;
        private RepositorioEF<TAB_ProdutosFornecedores> repForn;

        /// <summary>
        /// Creates both contexts bound to the current HTTP context, each with its own audit context
        /// built from the audit connection string. Runs at the start of the import and again after
        /// every batch handoff, so the loop always continues on contexts that no background task is
        /// saving.
        /// </summary>
        private void CarregarVariaveis(HttpContext contexto)
        {
            db = new DataBaseEntities(true);
            db.Context = contexto;
            db.Auditoria = new ContextAuditoria(new Repositorio.Conn(true, true).StrSQLAutitoria);

            db2 = new DataBaseEntities(true);
            db2.Context = contexto;
            db2.Auditoria = new ContextAuditoria(new Repositorio.Conn(true, true).StrSQLAutitoria);
        }
        #endregion

        /// <summary>
        /// Runs the whole import for one session. With ApagarImportar, every product table is
        /// emptied first. With Importar, products whose code already exists are skipped. With
        /// AtualizarImportar, existing products, barcodes, prices and ICMS rows are updated in
        /// place. Failures are not thrown to the caller; they end up in the progress message and
        /// log. Because the method is async void, callers cannot await it and learn of completion
        /// only through the progress bar.
        /// </summary>
        public async void ImportarArquivo(string guidSessao, Acao acao, HttpContext contexto, System.Text.Encoding encoding)
        {
            // Local copy of the session's progress; each AtualizaStatusProgresso call replaces it
            // with the stored object, and row errors are appended to its Log.
            StatusProgresso statusProgresso = new StatusProgresso();
            try
            {
                CarregarVariaveis(contexto);

                StreamReader reader = null;
                string conteudoTXT;
                int atual = 0;
                // Read once for the whole run; when true, every product processed gets an
                // AssinarRegistroPaf call further down.
                bool planoAtivo = db.ConfGeral.PlanoAtivo(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.ProdutosGrupos);

                // The upload must already sit at this per-user path under ~/Arquivos/Temp. The
                // finally block deletes it once the reader has been opened.
                string nameFileTemp = "Planilha_Produtos_" + db.SessionUser.Cod + ".csv";
                string caminhoFile = contexto.Server.MapPath("~/Arquivos/Temp/" + nameFileTemp);

                // Collects one task per batch save. All of them are awaited together just before
                // the final progress update.
                List<Task> tasks = new List<Task>();
                try
                {
                    try
                    {
                        // Reserved before anything is read or written. LiberaTabelas in the
                        // finally block releases the tables on both success and failure.
                        ReservaTabelas();

                        #region Carrega Dados do Arquivo

                        // Each flag turns true as soon as any row has a positive value in column
                        // 18, 19 or 20. During a wipe, they decide whether price types 2, 3 and 4
                        // are created.
                        bool possuiPrecoVenda2 = false;
                        bool possuiPrecoVenda3 = false;
                        bool possuiPrecoVenda4 = false;
                        List<string> linhasImportar = new List<string>();
                        List<string> categorias = new List<string>();
                        List<string> marcas = new List<string>();
                        // Maps a unit abbreviation from column 10 to its description from column
                        // 11. When an abbreviation repeats, only the description on its first row
                        // is kept.
                        Dictionary<string, string> unidadesMedida = new Dictionary<string, string>();

                        List<TAB_Produtos> produtosImportar = new List<TAB_Produtos>();
                        List<TAB_ProdutosCodigoBarra> produtosCodigoBarrasImportar = new List<TAB_ProdutosCodigoBarra>();
                        List<TAB_ProdutosPrecos> produtosPrecosImportar = new List<TAB_ProdutosPrecos>();
                        List<TAB_ProdutosPrecosMovimentacoes> produtosPrecosMovimentacoesImportar = new List<TAB_ProdutosPrecosMovimentacoes>();
                        List<TAB_ProdutosICMS> produtosICMSImportar = new List<TAB_ProdutosICMS>();
                        List<TAB_ProdutosEstoque> produtosEstoqueImportar = new List<TAB_ProdutosEstoque>();
                        // Number of data rows accepted by the first pass. It is the denominator of
                        // the progress percentage and marks the row that triggers the last in-loop
                        // batch.
                        int qtdTotalLinhasImportar = 0;

                        RepositorioEF<TAB_Produtos> repProd = new RepositorioEF<TAB_Produtos>();
                        RepositorioEF<TAB_ProdutosICMS> repIcms = new RepositorioEF<TAB_ProdutosICMS>();
                        RepositorioEF<TAB_ProdutosCodigoBarra> repBarras = new RepositorioEF<TAB_ProdutosCodigoBarra>();
                        RepositorioEF<TAB_ProdutosPrecos> repPreco = new RepositorioEF<TAB_ProdutosPrecos>();
                        repGrup = new RepositorioEF<TAB_ProdutosGrupos>();
                        repCategoria = new RepositorioEF<TAB_Categorias>();
                        repUnidMed = new RepositorioEF<TAB_ProdutosUnidades>();
                        repForn = new RepositorioEF<TAB_ProdutosFornecedores>();

                        #region Categorias, Marcas e Unidades de Medida

                        List<TAB_Categorias> categoriasCadastrados = new List<TAB_Categorias>();
                        List<TAB_ProdutosMarcas> marcasCadastrados = new List<TAB_ProdutosMarcas>();
                        List<TAB_ProdutosUnidades> unidadesMedidaCadastrados = new List<TAB_ProdutosUnidades>();

                        // Explicit codes from column 0 are tracked to catch repeats. For example,
                        // rows coded 5, 7 and 5 leave [5] in codigosRepetidos, and the import
                        // stops before anything is written.
                        List<int> codigosImportados = new List<int>();
                        List<int> codigosRepetidos = new List<int>();
                        int codTemp;

                        // First pass: every accepted line is kept in memory so the second and
                        // third passes can run after the optional wipe without reading the file
                        // again.
                        using (reader = new StreamReader(caminhoFile, encoding))
                        {
                            while ((conteudoTXT = reader.ReadLine()) != null)
                            {
                                // The literal "&nbsp" is turned into a space before the line is
                                // split on semicolons.
                                conteudoTXT = conteudoTXT.Replace("&nbsp", " ");
                                // Fields are read by position. Column 0 is the code, 1 the
                                // description, 2 the short description, 3 to 5 group, sub-group
                                // and division, 6 the brand, 7 the category, 10 and 11 the unit,
                                // 17 to 20 prices, 27 the barcode and 29 to 33 ICMS. Other
                                // positions up to 47 are used further down.
                                string[] vetLinha = conteudoTXT.Split(';');

                                //-- Evita carregar o cabeçalho ou linhas vazias
                                if (vetLinha.Count() < 2 || string.IsNullOrEmpty(vetLinha[1].Trim()) || (vetLinha[1].ToString().ToLower().Contains("descrição") && vetLinha[3].ToString().ToLower().Contains("grupo") && vetLinha[4].ToString().ToLower().Contains("sub-grupo") && vetLinha[5].ToString().ToLower().Contains("divisão")))
                                    continue;
                                // A row is skipped when it has fewer than two fields, has a blank
                                // description, or is the header line. The header is recognised
                                // only when columns 1, 3, 4 and 5 all carry their expected titles.
                                qtdTotalLinhasImportar++;

                                try
                                {
                                    // A row shorter than 21 fields throws here. The catch below
                                    // turns that into a business error that aborts the whole
                                    // import, unlike errors in the product loop, which skip only
                                    // one row.
                                    if (!possuiPrecoVenda2 && UtilImportador.ConversorHelper.Decimal(vetLinha[18]) > 0)
                                        possuiPrecoVenda2 = true;
                                    if (!possuiPrecoVenda3 && UtilImportador.ConversorHelper.Decimal(vetLinha[19]) > 0)
                                        possuiPrecoVenda3 = true;
                                    if (!possuiPrecoVenda4 && UtilImportador.ConversorHelper.Decimal(vetLinha[20]) > 0)
                                        possuiPrecoVenda4 = true;

                                    //Categoria
                                    if (!string.IsNullOrEmpty(vetLinha[7]))
                                    {
                                        // Categories are collected with repeats; they are made
                                        // distinct just before they are created.
                                        categorias.Add(vetLinha[7]);
                                    }
                                    //Marca
                                    if (!string.IsNullOrEmpty(vetLinha[6]))
                                    {
                                        marcas.Add(vetLinha[6]);
                                    }
                                    //Unidade de medida
                                    if (!string.IsNullOrEmpty(vetLinha[10]))
                                    {
                                        // The first description seen for an abbreviation wins;
                                        // later rows with the same abbreviation do not overwrite
                                        // it.
                                        if (unidadesMedida.Where(x => x.Key == vetLinha[10]).Count() == 0)
                                            unidadesMedida.Add(vetLinha[10], vetLinha[11]);
                                    }

                                    //Codigo
                                    codTemp = ConversorHelper.Int(vetLinha[0]);
                                    // A code of zero or less takes no part in the duplicate check,
                                    // because such rows receive a generated code in the product
                                    // loop.
                                    if (codTemp > 0)
                                    {
                                        if (!codigosImportados.Contains(codTemp))
                                            codigosImportados.Add(codTemp);
                                        else
                                            codigosRepetidos.Add(codTemp);
                                    }


                                }
                                catch (Exception)
                                {
                                    // The rethrown message carries the raw line, which reaches the
                                    // user through the outer catch as the import's error message.
                                    throw new RegraDeNegocioException($"Falha ao ler a linha {conteudoTXT}");
                                }

                                // The line is stored after the &nbsp replacement, so later passes
                                // split the cleaned text.
                                linhasImportar.Add(conteudoTXT);
                            }

                            // Checked only after the whole file has been read, so the message
                            // lists every repeated code at once.
                            if (codigosRepetidos.Count > 0)
                                throw new RegraDeNegocioException($"Falha ao importar dados, há códigos duplicados [{string.Join(",", codigosRepetidos)}]");


                            //-- Caso a ação seja de apagar os Produtos cadastrados
                            if (acao == Acao.ApagarImportar)
                            {
                                // The wipe runs only after the file has passed the first pass, so
                                // a file that fails to read leaves existing data untouched.
                                AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, "Excluindo os produtos cadastrados", 0, "");

                                // All deletes share one transaction. If any statement fails, the
                                // rollback restores every table and the import stops with the
                                // database error in the message. TAB_Produtos is emptied last.
                                using (var transaction = db.Database.BeginTransaction())
                                {
                                    try
                                    {
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosCodigoBarra");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosICMS");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosGrupos");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_Categorias");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosMarcas");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosUnidades");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosPrecosMovimentacoes");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosPrecos");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosKitPrecos");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosKit");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ConfiguradorCodigoBarrasEtiquetas");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosFormacaoPrecos");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosFormulacoesComponentes");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosFormulacoes");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_UsuariosProdutosPrecosTipos");
                                        // Price types with codes 97, 98, 99 and 99999 survive the
                                        // wipe. Codes 1 to 4 are removed here and recreated below,
                                        // so inserting them again does not collide.
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosPrecosTipos Where Cod not in (97,98,99,99999)");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_KardexHistoricosCustos");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_Kardex");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ComprasItensFaltantes");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosEstoque");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosFornecedoresAssociar");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosFornecedores");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosICMSSTRetidoAnteriormente");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosCustoReposicaoMovimentacao");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_ProdutosAlteracoes");
                                        db.Database.ExecuteSqlCommand("DELETE FROM TAB_Produtos");

                                        transaction.Commit();
                                    }
                                    catch (Exception ex)
                                    {
                                        transaction.Rollback();
                                        throw new RegraDeNegocioException($"Falha ao apagar registros: {ex.Message}");
                                    }
                                }

                                // The reseeds run outside the transaction above, each as its own
                                // command.
                                AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, "Ajustando as chaves das tabelas que são identidade", 0, "");

                                string cmdSQLReset = string.Empty;
                                // Each block makes the next identity value 1, assuming an
                                // increment of 1. A table whose identity has been used is reseeded
                                // to 0, so the next insert gets 0 + 1. A table never used is
                                // reseeded to 1, which the first insert takes as is.
                                cmdSQLReset = "  IF EXISTS (SELECT * FROM sys.identity_columns WHERE object_id = OBJECT_ID('dbo.TAB_ProdutosMarcas') AND last_value IS NOT NULL)  ";
                                cmdSQLReset += "    DBCC CHECKIDENT ('dbo.TAB_ProdutosMarcas', RESEED, 0); ";
                                cmdSQLReset += " ELSE  ";
                                cmdSQLReset += "    DBCC CHECKIDENT ('dbo.TAB_ProdutosMarcas', RESEED, 1); ";
                                db.Database.ExecuteSqlCommand(cmdSQLReset);
                                cmdSQLReset = "  IF EXISTS (SELECT * FROM sys.identity_columns WHERE object_id = OBJECT_ID('dbo.TAB_ProdutosPrecosMovimentacoes') AND last_value IS NOT NULL)  ";
                                cmdSQLReset += "    DBCC CHECKIDENT ('dbo.TAB_ProdutosPrecosMovimentacoes', RESEED, 0); ";
                                cmdSQLReset += " ELSE  ";
                                cmdSQLReset += "    DBCC CHECKIDENT ('dbo.TAB_ProdutosPrecosMovimentacoes', RESEED, 1); ";
                                db.Database.ExecuteSqlCommand(cmdSQLReset);
                                cmdSQLReset = "  IF EXISTS (SELECT * FROM sys.identity_columns WHERE object_id = OBJECT_ID('dbo.TAB_Kardex') AND last_value IS NOT NULL)  ";
                                cmdSQLReset += "    DBCC CHECKIDENT ('dbo.TAB_Kardex', RESEED, 0); ";
                                cmdSQLReset += " ELSE  ";
                                cmdSQLReset += "    DBCC CHECKIDENT ('dbo.TAB_Kardex', RESEED, 1); ";
                                db.Database.ExecuteSqlCommand(cmdSQLReset);
                                cmdSQLReset = "  IF EXISTS (SELECT * FROM sys.identity_columns WHERE object_id = OBJECT_ID('dbo.TAB_KardexHistoricosCustos') AND last_value IS NOT NULL)  ";
                                cmdSQLReset += "    DBCC CHECKIDENT ('dbo.TAB_KardexHistoricosCustos', RESEED, 0); ";
                                cmdSQLReset += " ELSE  ";
                                cmdSQLReset += "    DBCC CHECKIDENT ('dbo.TAB_KardexHistoricosCustos', RESEED, 1); ";
                                db.Database.ExecuteSqlCommand(cmdSQLReset);
                                cmdSQLReset = "  IF EXISTS (SELECT * FROM sys.identity_columns WHERE object_id = OBJECT_ID('dbo.TAB_ProdutosEstoque') AND last_value IS NOT NULL)  ";
                                cmdSQLReset += "    DBCC CHECKIDENT ('dbo.TAB_ProdutosEstoque', RESEED, 0); ";
                                cmdSQLReset += " ELSE  ";
                                cmdSQLReset += "    DBCC CHECKIDENT ('dbo.TAB_ProdutosEstoque', RESEED, 1); ";
                                db.Database.ExecuteSqlCommand(cmdSQLReset);
                                cmdSQLReset = "  IF EXISTS (SELECT * FROM sys.identity_columns WHERE object_id = OBJECT_ID('dbo.TAB_ProdutosFornecedoresAssociar') AND last_value IS NOT NULL)  ";
                                cmdSQLReset += "    DBCC CHECKIDENT ('dbo.TAB_ProdutosFornecedoresAssociar', RESEED, 0); ";
                                cmdSQLReset += " ELSE  ";
                                cmdSQLReset += "    DBCC CHECKIDENT ('dbo.TAB_ProdutosFornecedoresAssociar', RESEED, 1); ";
                                db.Database.ExecuteSqlCommand(cmdSQLReset);

                                // Price type 1 is always created after a wipe; types 2 to 4 only
                                // when the file has a positive value in the matching column.
                                AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, "Cadastrando as tabelas de preço padrão", 0, "");
                                TAB_ProdutosPrecosTipos prodPrecoTipo = new TAB_ProdutosPrecosTipos();
                                prodPrecoTipo.Cod = 1;
                                prodPrecoTipo.Descricao = "PREÇO DE VENDA";
                                prodPrecoTipo.Inativo = false;
                                // Validated against db before being added; a failed validation
                                // stops the import, because this code sits outside the per-row
                                // catch.
                                prodPrecoTipo.Validar(TipoDeValidacao.Cadastrar, db);
                                db.TAB_ProdutosPrecosTipos.Add(prodPrecoTipo);
                                if (possuiPrecoVenda2)
                                {
                                    prodPrecoTipo = new TAB_ProdutosPrecosTipos();
                                    prodPrecoTipo.Cod = 2;
                                    prodPrecoTipo.Descricao = "PREÇO DE VENDA 2";
                                    prodPrecoTipo.Inativo = false;
                                    prodPrecoTipo.Validar(TipoDeValidacao.Cadastrar, db);
                                    db.TAB_ProdutosPrecosTipos.Add(prodPrecoTipo);
                                }
                                if (possuiPrecoVenda3)
                                {
                                    prodPrecoTipo = new TAB_ProdutosPrecosTipos();
                                    prodPrecoTipo.Cod = 3;
                                    prodPrecoTipo.Descricao = "PREÇO DE VENDA 3";
                                    prodPrecoTipo.Inativo = false;
                                    prodPrecoTipo.Validar(TipoDeValidacao.Cadastrar, db);
                                    db.TAB_ProdutosPrecosTipos.Add(prodPrecoTipo);
                                }
                                if (possuiPrecoVenda4)
                                {
                                    prodPrecoTipo = new TAB_ProdutosPrecosTipos();
                                    prodPrecoTipo.Cod = 4;
                                    prodPrecoTipo.Descricao = "PREÇO DE VENDA 4";
                                    prodPrecoTipo.Inativo = false;
                                    prodPrecoTipo.Validar(TipoDeValidacao.Cadastrar, db);
                                    db.TAB_ProdutosPrecosTipos.Add(prodPrecoTipo);
                                }
                                // One SaveChanges stores all price types created above, before any
                                // product price refers to them.
                                db.SaveChanges();

                                cmdSQLReset = null;
                                prodPrecoTipo = null;
                            }
                            #endregion

                            #region Grupos de Produtos / Categorias / Marcas / Unidades de Medida Cadastrados
                            // These caches are loaded after the optional wipe, so they hold what
                            // existed before any product row of this run. Later lookups for
                            // groups, ICMS, prices and barcodes search these lists instead of
                            // querying again.
                            List<TAB_ProdutosGrupos> produtosGruposCadastrados = db.TAB_ProdutosGrupos.ToList();
                            List<TAB_ProdutosICMS> produtosICMSCadastrados = db.TAB_ProdutosICMS.ToList();
                            List<TAB_ProdutosPrecos> produtosPrecosCadastrados = db.TAB_ProdutosPrecos.ToList();
                            List<TAB_ProdutosCodigoBarra> produtosCodigoBarraCadastrados = db.TAB_ProdutosCodigoBarra.ToList();
                            #endregion
                            #endregion

                            #region Grupo de produtos
                            // db2 runs without automatic change detection, which is why
                            // CadastrarGrupo marks the Nivel property as modified by hand.
                            db2.Configuration.AutoDetectChangesEnabled = false;
                            repGrup.Context = db2;
                            repCategoria.Context = db2;
                            repUnidMed.Context = db2;

                            AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, "Importando os grupos de produtos", 0, "");
                            // Second pass: builds the group tree. Each level is looked up by
                            // description and parent code, created when missing, and added to the
                            // cache so later rows reuse it. For example, BEBIDAS / REFRIGERANTE /
                            // LATA yields BEBIDAS under parent 0, REFRIGERANTE under BEBIDAS.Cod,
                            // and LATA under REFRIGERANTE.Cod.
                            foreach (string linha in linhasImportar)
                            {
                                TAB_ProdutosGrupos grupo = null;
                                TAB_ProdutosUnidades unidadeMedida = null;

                                #region Grupo de Produtos, Categoria, Marca e Unidade de Medida

                                string[] vetLinha = linha.Split(';');

                                //Grupo
                                if (!string.IsNullOrEmpty(vetLinha[3]))
                                {
                                    // In this pass top-level groups use parent 0, not null, and
                                    // RetornaGrupo treats the two as different parents.
                                    grupo = this.RetornaGrupo(vetLinha[3], 0, produtosGruposCadastrados);
                                    if (grupo == null)
                                    {
                                        grupo = this.CadastrarGrupo(vetLinha[3], 0, contexto);
                                        produtosGruposCadastrados.Add(grupo);
                                    }

                                    //SubGrupo
                                    if (!string.IsNullOrEmpty(vetLinha[4]))
                                    {
                                        int codGrupoPai = grupo.Cod;
                                        grupo = this.RetornaGrupo(vetLinha[4], codGrupoPai, produtosGruposCadastrados);
                                        if (grupo == null)
                                        {
                                            grupo = this.CadastrarGrupo(vetLinha[4], codGrupoPai, contexto);
                                            produtosGruposCadastrados.Add(grupo);
                                        }

                                        //Divisao
                                        if (!string.IsNullOrEmpty(vetLinha[5]))
                                        {
                                            codGrupoPai = grupo.Cod;
                                            grupo = this.RetornaGrupo(vetLinha[5], codGrupoPai, produtosGruposCadastrados);
                                            if (grupo == null)
                                            {
                                                grupo = this.CadastrarGrupo(vetLinha[5], codGrupoPai, contexto);
                                                produtosGruposCadastrados.Add(grupo);
                                            }
                                        }
                                    }
                                }
                                #endregion
                            }
                            // When the cache is still empty, it is reloaded from the database.
                            if (produtosGruposCadastrados.Count == 0)
                                produtosGruposCadastrados = db.TAB_ProdutosGrupos.ToList();
                            #endregion

                            #region Categorias
                            if (categorias.Count > 0)
                            {
                                AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, "Importando as Categorias", 0, "");

                                // Distinct compares exact strings, so "Limpeza" and "LIMPEZA"
                                // become two categories.
                                categorias = categorias.Distinct().ToList();
                                foreach (string c in categorias)
                                {
                                    // CadastrarCategoria returns an existing category with the
                                    // same description, or creates and saves a new one.
                                    TAB_Categorias cat = this.CadastrarCategoria(c, contexto);
                                    categoriasCadastrados.Add(cat);
                                }
                            }
                            #endregion

                            #region Marcas
                            if (marcas.Count > 0)
                            {
                                AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, "Importando as Marcas", 0, "");

                                marcas = marcas.Distinct().ToList();
                                foreach (string m in marcas)
                                {
                                    TAB_ProdutosMarcas mar = this.CadastrarMarca(m, contexto);
                                    marcasCadastrados.Add(mar);
                                }
                            }
                            #endregion

                            #region Unidade de Medida
                            if (unidadesMedida.Count > 0)
                            {
                                AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, "Importando as Unidades de Medida", 0, "");

                                foreach (var item in unidadesMedida)
                                {
                                    // The list starts empty and the dictionary keys are already
                                    // unique, so every collected unit goes through
                                    // CadastrarUnidadeMedida, which reuses a stored unit with the
                                    // same abbreviation.
                                    if (unidadesMedidaCadastrados.Where(x => x.Sigla.Equals(item.Key)).Count() == 0)
                                    {
                                        TAB_ProdutosUnidades unidMedida = this.CadastrarUnidadeMedida(item.Key, item.Value, contexto);
                                        unidadesMedidaCadastrados.Add(unidMedida);
                                    }
                                }
                            }
                            #endregion
                            #region Produtos

                            // These repositories are bound to db only to compute the starting
                            // codes below; the loop does not use them again.
                            repProd.Context = db;
                            repBarras.Context = db;
                            repIcms.Context = db;
                            repPreco.Context = db;

                            // Starting code for products given without a code, ignoring the three
                            // excluded codes. From here the counter is incremented in memory,
                            // because new products are not saved until their batch runs.
                            int codigoProdGerado = repProd.GetNext(x => x.Cod, x => x.Cod != 999997 && x.Cod != 999998 && x.Cod != 999999, true);
                            // The barcode and ICMS counters are also advanced in memory, one per
                            // new barcode and three per ICMS set, for the same reason.
                            int codigoCodBarrasGerado = repBarras.GetNext(x => x.Cod);
                            int codigoICMSGerado = repIcms.GetNext(x => x.Cod);

                            TAB_Produtos produto;
                            foreach (string linha in linhasImportar)
                            {
                                // Reapplied on every row because CarregarVariaveis may have
                                // replaced both contexts after the last batch.
                                db.Configuration.AutoDetectChangesEnabled = false;
                                db2.Configuration.AutoDetectChangesEnabled = false;

                                // The stock helper is bound to the current db, and the supplier
                                // and group repositories are rebound to the current contexts for
                                // the same reason.
                                Produto.Estoque.Estoque statusEstoque = new Produto.Estoque.Estoque(db);
                                repForn.Context = db;
                                repGrup.Context = db2;
                                repUnidMed.Context = db2;

                                string[] vetLinha = linha.Split(';');
                                try
                                {
                                    atual++;
                                    // Percent of rows processed. For example, row 150 of 1000
                                    // gives 150 / 1000 * 100 = 15.
                                    int percAtual = ConversorHelper.Int(ConversorHelper.Decimal(atual) / qtdTotalLinhasImportar * 100);
                                    percAtual = percAtual >= 100 ? 99 : percAtual;//Evita que chegue a 100% antes da gravação do DB.Committe finalizar, pois pode causar controle de concorrencia
                                    AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, $"Importando produto: {atual} de {qtdTotalLinhasImportar} ", percAtual);

                                    produto = null;
                                    TAB_ProdutosGrupos grupo = null;
                                    TAB_ProdutosUnidades unidadeMedida = null;
                                    TAB_Categorias categoria = null;
                                    TAB_ProdutosMarcas marca = null;
                                    int codProdGerado = 0;
                                    int codGrupoPai = 0;
                                    decimal custoAquisicao = 0;
                                    decimal custoAtual = 0;
                                    decimal custoMedio = 0;
                                    decimal preco = 0;
                                    #region Grupo de Produtos, Categoria, Marca e Unidade de Medida

                                    //Grupo
                                    if (string.IsNullOrEmpty(vetLinha[3]))
                                    {
                                        // When the row names no group, the lookup runs with the
                                        // empty description and a null parent. If nothing matches,
                                        // a parentless group named "Produtos" is created and
                                        // cached.
                                        grupo = this.RetornaGrupo(vetLinha[3], null, produtosGruposCadastrados);
                                        if (grupo == null)
                                        {
                                            grupo = this.CadastrarGrupo("Produtos", null, contexto);
                                            produtosGruposCadastrados.Add(grupo);
                                        }
                                    }
                                    else
                                    {
                                        // Named groups are only looked up here; the second pass
                                        // has already created them, with top-level groups under
                                        // parent 0.
                                        grupo = this.RetornaGrupo(vetLinha[3], 0, produtosGruposCadastrados);
                                        if (grupo != null)
                                        {
                                            //SubGrupo
                                            if (!string.IsNullOrEmpty(vetLinha[4]))
                                            {
                                                codGrupoPai = grupo.Cod;
                                                grupo = this.RetornaGrupo(vetLinha[4], codGrupoPai, produtosGruposCadastrados);

                                                //Divisao
                                                if (!string.IsNullOrEmpty(vetLinha[5]))
                                                {
                                                    codGrupoPai = grupo.Cod;
                                                    grupo = this.RetornaGrupo(vetLinha[5], codGrupoPai, produtosGruposCadastrados);
                                                }
                                            }
                                        }

                                    }
                                    // A row whose group cannot be resolved fails with this
                                    // business error; it is logged and the loop moves on to the
                                    // next row.
                                    if (grupo == null)
                                    {
                                        throw new RegraDeNegocioException("Grupo não informado.");
                                    }

                                    // Unidade de Medida
                                    if (!string.IsNullOrEmpty(vetLinha[10]))
                                    {
                                        // Unit lookup is by exact abbreviation. An unknown or
                                        // empty abbreviation falls back to "UN", which is created
                                        // and cached the first time it is needed.
                                        unidadeMedida = unidadesMedidaCadastrados.Where(x => x.Sigla.Equals(vetLinha[10])).FirstOrDefault();
                                    }
                                    if (unidadeMedida == null)
                                    {
                                        unidadeMedida = unidadesMedidaCadastrados.Where(g => g.Sigla.Equals("UN")).FirstOrDefault();
                                        if (unidadeMedida == null)
                                        {
                                            unidadeMedida = this.CadastrarUnidadeMedida("UN", "UNIDADE", contexto);
                                            unidadesMedidaCadastrados.Add(unidadeMedida);
                                        }
                                    }
                                    if (unidadeMedida == null)
                                    {
                                        throw new RegraDeNegocioException("Unidade de medida não informada.");
                                    }

                                    //Categoria
                                    if (!string.IsNullOrEmpty(vetLinha[7]))
                                    {
                                        // Category and brand are matched by exact description.
                                        // When no match is found, the product is left without a
                                        // category or brand.
                                        categoria = categoriasCadastrados.Where(g => g.Descricao.Equals(vetLinha[7])).FirstOrDefault();
                                    }

                                    //Marca
                                    if (!string.IsNullOrEmpty(vetLinha[6]))
                                    {
                                        marca = marcasCadastrados.Where(g => g.Descricao.Equals(vetLinha[6])).FirstOrDefault();
                                    }

                                    produto = new TAB_Produtos();
                                    TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Cadastrar;

                                    codProdGerado = ConversorHelper.Int(vetLinha[0].Trim());

                                    // For Importar and AtualizarImportar, the product is looked up
                                    // by its spreadsheet code. Importar skips the row when the
                                    // product exists; AtualizarImportar switches to updating it. A
                                    // skipped row never reaches the batch check below, so its
                                    // pending items wait for the next batch or the final flush.
                                    if (acao == Acao.AtualizarImportar || acao == Acao.Importar)
                                    {
                                        produto = db.TAB_Produtos.Find(codProdGerado);
                                        if (produto == null)
                                            produto = new TAB_Produtos();
                                        else if (acao == Acao.Importar)
                                            continue;
                                        else
                                            tipoDeValidacao = TipoDeValidacao.Atualizar;
                                    }

                                    //-- Caso seja cadastro pega o ultimo código e incrementa um número
                                    if (tipoDeValidacao == TipoDeValidacao.Cadastrar)
                                    {
                                        // A new product coded 0 takes the running counter. For
                                        // example, with the counter at 120, two such rows get
                                        // codes 120 and 121. A new product with a nonzero code
                                        // keeps that code.
                                        if (codProdGerado == 0)
                                        {
                                            produto.Cod = codigoProdGerado;
                                            codigoProdGerado++;
                                        }
                                        else
                                            produto.Cod = codProdGerado;

                                    }

                                    codProdGerado = produto.Cod;
                                    produto.Descricao = vetLinha[1].Trim();
                                    // The description is cut to its first 120 characters.
                                    if (produto.Descricao.Length > 120)
                                        produto.Descricao = produto.Descricao.Substring(0, 120);

                                    produto.DescricaoReduzida = vetLinha[2].Trim();
                                    produto.CodProdutosGrupos = grupo.Cod;
                                    if (categoria != null)
                                        produto.CodCategorias = categoria.Cod;

                                    if (marca != null)
                                        produto.CodProdutosMarcas = marca.Cod;

                                    if (!string.IsNullOrEmpty(vetLinha[8]))
                                        produto.Referencia = vetLinha[8].Trim();
                                    else
                                        produto.Referencia = string.Empty;

                                    produto.Texto = vetLinha[9] ?? string.Empty;
                                    produto.UnidadeVenda = unidadeMedida.Sigla;
                                    produto.UnidadeCompra = unidadeMedida.Sigla;
                                    produto.PesoBruto = UtilImportador.ConversorHelper.Decimal(vetLinha[12]);
                                    produto.PesoLiquido = UtilImportador.ConversorHelper.Decimal(vetLinha[13]);
                                    produto.CEST = vetLinha[15].Trim();
                                    // A CEST of six characters or fewer is left-padded with zeros
                                    // to seven, so "12345" becomes "0012345".
                                    if (!string.IsNullOrEmpty(produto.CEST) && produto.CEST.Length <= 6)
                                        produto.CEST = produto.CEST.PadLeft(7, '0');

                                    produto.NCM = vetLinha[16].Trim();
                                    // A seven-digit NCM gets a leading zero, so "2202100" becomes
                                    // "02202100". Any result whose length is neither 2 nor 8 is
                                    // replaced by "00".
                                    if (produto.NCM.Length == 7)
                                        produto.NCM = $"0{produto.NCM}";
                                    if (produto.NCM.Length != 2 && produto.NCM.Length != 8)
                                        produto.NCM = "00";

                                    // An empty column 28 means the product is active. Inactive
                                    // products skip the stock entry further down.
                                    if (!string.IsNullOrEmpty(vetLinha[28].Trim()))
                                        produto.Ativo = ConversorHelper.Bool(vetLinha[28].Trim());
                                    else
                                        produto.Ativo = true;

                                    produto.QuantidadeCompra = 1;
                                    produto.QuantidadeVenda = 1;
                                    // Only the value 1 turns these flags on; anything else stores
                                    // 0.
                                    if (ConversorHelper.Int(vetLinha[34]) == 1)
                                        produto.PermiteVendaFracionada = 1;
                                    else
                                        produto.PermiteVendaFracionada = 0;

                                    if (ConversorHelper.Int(vetLinha[35]) == 1)
                                        produto.ControlarLote = 1;
                                    else
                                        produto.ControlarLote = 0;

                                    if (!string.IsNullOrEmpty(vetLinha[14].Trim()))
                                        produto.Origem = ConversorHelper.Byte(vetLinha[14].Trim());
                                    else
                                        produto.Origem = 0;

                                    produto.ListServLC116 = string.Empty;
                                    produto.RegistradoAnvisa = false;
                                    // The cost field is set only when column 26 holds a positive
                                    // value.
                                    if (UtilImportador.ConversorHelper.Decimal(vetLinha[26]) > 0)
                                        produto.CustoCotacaoLiquido = UtilImportador.ConversorHelper.Decimal(vetLinha[26]);
                                    produto.PisCofins = ConversorHelper.Byte(vetLinha[39]);
                                    produto.AliquotaPIS = Evvavex.Util.ConversorHelper.Decimal(vetLinha[40]);
                                    produto.AliquotaCOFINS = Evvavex.Util.ConversorHelper.Decimal(vetLinha[41]);

                                    string cstPisCofins = vetLinha[43];
                                    // A single-digit CST is padded to two, so "1" becomes "01";
                                    // other values are stored as read. The same value goes to both
                                    // the PIS and COFINS outputs.
                                    if (cstPisCofins.Length == 1 && Char.IsNumber(cstPisCofins[0]))
                                    {
                                        cstPisCofins = "0" + cstPisCofins;
                                        produto.CSTPisSaida = cstPisCofins;
                                        produto.CSTCofinsSaida = cstPisCofins;
                                    }
                                    else
                                    {
                                        produto.CSTPisSaida = cstPisCofins;
                                        produto.CSTCofinsSaida = cstPisCofins;
                                    }

                                    string codContribuicaoSocial = vetLinha[45];
                                    // Padded the same way as the CST: one digit becomes two, and
                                    // anything else is kept as is.
                                    if(codContribuicaoSocial.Length == 1 && Char.IsNumber(codContribuicaoSocial[0]))
                                    {
                                        codContribuicaoSocial = "0" + codContribuicaoSocial;
                                        produto.CodigoContribuicaoSocial = codContribuicaoSocial;
                                    }
                                    else
                                    {
                                        produto.CodigoContribuicaoSocial = codContribuicaoSocial;
                                    }

                                    // Column 42 supplies both input CSTs; column 43 above supplies
                                    // both output CSTs.
                                    produto.CSTPisEntrada = vetLinha[42];
                                    produto.CSTCofinsEntrada = vetLinha[42];
                                    produto.CodTipoCreditoPisCofins = vetLinha[44];
                                    produto.NaturezaReceitaPisCofins = vetLinha[46];
                                    produto.BaseCalculoCreditoPisCofins = vetLinha[47];

                                    // New products wait in produtosImportar until their batch.
                                    // Existing ones are attached to db as Modified and have their
                                    // current description recorded through
                                    // GravarProdutoAlteracoes.
                                    produto.Validar(tipoDeValidacao, db, false);
                                    if (tipoDeValidacao == TipoDeValidacao.Cadastrar)
                                        produtosImportar.Add(produto);
                                    else
                                    {
                                        db.Entry(produto).State = EntityState.Modified;
                                        new GravarProdutoAlteracoes(db).GravarAlteracaoDescricaoPorProduto(produto.Cod, produto.Descricao, false);
                                    }

                                    //Código de Barras
                                    string CodigoBarras = vetLinha[27].Trim().SomenteNumeros();
                                    // Only the digits of column 27 are kept; a column with no
                                    // digits creates no barcode.
                                    if (CodigoBarras.Length > 0)
                                    {
                                        TAB_ProdutosCodigoBarra codigoBarras = new TAB_ProdutosCodigoBarra();
                                        TipoDeValidacao tipoDeValidacaoBarra = TipoDeValidacao.Cadastrar;
                                        // On update, the product's first stored barcode is
                                        // overwritten; a product without one gets a new row with
                                        // the next generated code.
                                        if (acao == Acao.AtualizarImportar)
                                        {
                                            codigoBarras = db.TAB_ProdutosCodigoBarra.Where(x => x.CodProdutos == produto.Cod).FirstOrDefault();
                                            if (codigoBarras == null)
                                            {
                                                codigoBarras = new TAB_ProdutosCodigoBarra();
                                                codigoBarras.Cod = codigoCodBarrasGerado;
                                                codigoCodBarrasGerado++;
                                            }
                                            else
                                                tipoDeValidacaoBarra = TipoDeValidacao.Atualizar;
                                        }
                                        else
                                        {
                                            codigoBarras.Cod = codigoCodBarrasGerado;
                                            codigoCodBarrasGerado++;
                                        }

                                        codigoBarras.CodigoBarra = CodigoBarras;
                                        // A 14-digit barcode is stored with Tipo 1; any other
                                        // length gets Tipo 0.
                                        if (CodigoBarras.Length == 14)
                                            codigoBarras.Tipo = 1;
                                        else
                                            codigoBarras.Tipo = 0;
                                        codigoBarras.CodProdutos = produto.Cod;

                                        // The repeat check searches only the barcodes cached at
                                        // the start, looking for the same barcode on the same
                                        // product under a different code.
                                        if (produtosCodigoBarraCadastrados.Where(x => x.Cod != codigoBarras.Cod && x.CodigoBarra == codigoBarras.CodigoBarra && x.CodProdutos == codigoBarras.CodProdutos).Any())
                                            throw new RegraDeNegocioException($"Código de Barras {codigoBarras.CodigoBarra} já cadastrado.");

                                        codigoBarras.Validar(tipoDeValidacaoBarra, db, false);
                                        if (tipoDeValidacaoBarra == TipoDeValidacao.Cadastrar)
                                            produtosCodigoBarrasImportar.Add(codigoBarras);
                                        else
                                            db.Entry(codigoBarras).State = EntityState.Modified;
                                    }

                                    // Up to three supplier codes, from columns 36 to 38, are
                                    // linked. A code that is not in TAB_Clientes makes
                                    // GravaFornecedor throw, which fails the row.
                                    int cod = ConversorHelper.Int(vetLinha[36]);
                                    if (cod > 0)
                                        GravaFornecedor(produto, cod);

                                    cod = ConversorHelper.Int(vetLinha[37]);
                                    if (cod > 0)
                                        GravaFornecedor(produto, cod);
                                    cod = ConversorHelper.Int(vetLinha[38]);
                                    if (cod > 0)
                                        GravaFornecedor(produto, cod);

                                    // Every product processed is signed when the plan flag is on,
                                    // whether it was created or updated.
                                    if (planoAtivo)
                                        new IndicarAlteracao(db).AssinarRegistroPaf(produto.Cod, "TAB_Produtos", false);

                                    // Preços
                                    preco = UtilImportador.ConversorHelper.Decimal(vetLinha[17]);
                                    if (preco > 0)
                                        GravarProdutosPrecos(acao, produto.Cod, 1, preco, produtosPrecosCadastrados, ref produtosPrecosImportar, ref produtosPrecosMovimentacoesImportar);

                                    preco = UtilImportador.ConversorHelper.Decimal(vetLinha[18]);
                                    if (preco > 0)
                                        GravarProdutosPrecos(acao, produto.Cod, 2, preco, produtosPrecosCadastrados, ref produtosPrecosImportar, ref produtosPrecosMovimentacoesImportar);

                                    preco = UtilImportador.ConversorHelper.Decimal(vetLinha[19]);
                                    if (preco > 0)
                                        GravarProdutosPrecos(acao, produto.Cod, 3, preco, produtosPrecosCadastrados, ref produtosPrecosImportar, ref produtosPrecosMovimentacoesImportar);

                                    preco = UtilImportador.ConversorHelper.Decimal(vetLinha[20]);
                                    if (preco > 0)
                                        GravarProdutosPrecos(acao, produto.Cod, 4, preco, produtosPrecosCadastrados, ref produtosPrecosImportar, ref produtosPrecosMovimentacoesImportar);

                                    //Estoque
                                    if (produto.Ativo.GetValueOrDefault())
                                    {
                                        custoAquisicao = UtilImportador.ConversorHelper.Decimal(vetLinha[24]);
                                        custoAtual = UtilImportador.ConversorHelper.Decimal(vetLinha[25]);
                                        custoMedio = UtilImportador.ConversorHelper.Decimal(vetLinha[21]);

                                        //-- Acerto de estoque
                                        if (custoAquisicao > 0 || custoAtual > 0 || custoMedio > 0)
                                        {
                                            AcertoEstoque acertoEstoque = new AcertoEstoque();
                                            acertoEstoque.CodEmpresas = ConversorHelper.Int(vetLinha[22]);
                                            if (acertoEstoque.CodEmpresas == 0)
                                                acertoEstoque.CodEmpresas = 1;
                                            acertoEstoque.TipoEstoque = ConversorHelper.Byte(vetLinha[23]);
                                            if (acertoEstoque.TipoEstoque == 0)
                                                acertoEstoque.TipoEstoque = (byte)RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque;
                                            acertoEstoque.CodProdutos = produto.Cod;
                                            acertoEstoque.Quantidade = custoMedio;
                                            acertoEstoque.Custo = custoAquisicao;
                                            acertoEstoque.CustoMedio = custoAtual;
                                            acertoEstoque.MotivoAcerto = "Estoque Inicial Importado.";

                                            // asImportador receives the pending stock list by
                                            // reference, so the rows it creates join the current
                                            // batch instead of being saved on their own. The
                                            // group's CalculoCusto is passed along with the
                                            // product flags.
                                            statusEstoque.asImportador(new MV_Produto() { Ativo = produto.Ativo, CalculoCusto = (byte)grupo.CalculoCusto.GetValueOrDefault(),
                                                CodProdutosGrupos = produto.CodProdutosGrupos, ControlarGrade = (byte?)produto.ControlarGrade,
                                                ControlarLote = (byte?)produto.ControlarLote }, ref produtosEstoqueImportar).AcertoEstoque(acertoEstoque, false);
                                        }
                                    }

                                    // ICMS
                                    if (!string.IsNullOrEmpty(vetLinha[29]) || !string.IsNullOrEmpty(vetLinha[30]) || UtilImportador.ConversorHelper.Decimal(vetLinha[31]) > 0 || UtilImportador.ConversorHelper.Decimal(vetLinha[32]) > 0 || UtilImportador.ConversorHelper.Decimal(vetLinha[33]) > 0)
                                    {

                                        // Three ICMS rows, for "I", "R1" and "R2", are written
                                        // with consecutive codes and the same column values. The
                                        // counter always advances by three. For example, 50 yields
                                        // 50, 51 and 52, and the next set starts at 53, even when
                                        // existing rows were updated instead.
                                        this.GravarProdutosICMS(acao, codigoICMSGerado, produto.Cod, "I", vetLinha, produtosICMSCadastrados, ref produtosICMSImportar);
                                        this.GravarProdutosICMS(acao, codigoICMSGerado + 1, produto.Cod, "R1", vetLinha, produtosICMSCadastrados, ref produtosICMSImportar);
                                        this.GravarProdutosICMS(acao, codigoICMSGerado + 2, produto.Cod, "R2", vetLinha, produtosICMSCadastrados, ref produtosICMSImportar);

                                        codigoICMSGerado = codigoICMSGerado + 3;
                                    }
                                    #endregion

                                    // A batch is cut every 3000th row and on the last counted row,
                                    // provided new products are pending or the current row was an
                                    // update. For 7000 rows, that gives batches at 3000, 6000 and
                                    // 7000. The contexts are then recreated so the task keeps the
                                    // old db to itself.
                                    if (((atual % 3000) == 0 || atual == qtdTotalLinhasImportar) && (produtosImportar.Count > 0 || tipoDeValidacao == TipoDeValidacao.Atualizar))
                                    {
                                        tasks.Add(this.CriaPersistenciaEntidadesProdutos(db, ref produtosImportar, ref produtosCodigoBarrasImportar, ref produtosPrecosImportar, ref produtosPrecosMovimentacoesImportar, ref produtosEstoqueImportar, ref produtosICMSImportar));
                                        CarregarVariaveis(contexto);
                                    }
                                }
                                catch (RegraDeNegocioException ex)
                                {
                                    // The row's code, description, message and raw line are
                                    // logged, and the progress is rewritten with its current
                                    // values. Items queued earlier for the same row stay queued,
                                    // and the loop continues with the next row.
                                    statusProgresso.Log.AppendLine($"Produto {vetLinha[0]} - {vetLinha[1]} [{ex.Message.RetirarTagHtml()}] - [{linha}] ");
                                    AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, statusProgresso.StatusAtual, (int)statusProgresso.Percentual, statusProgresso.Mensagem);

                                }
                                catch (Exception ex)
                                {
                                    statusProgresso.Log.AppendLine($"Produto {vetLinha[0]} - {vetLinha[1]} [{ex.Message}] - [{linha}] ");
                                    AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, statusProgresso.StatusAtual, (int)statusProgresso.Percentual, statusProgresso.Mensagem);
                                }
                                statusEstoque = null;

                            }

                            // Final flush for anything still pending, including updates and
                            // supplier links tracked only by db.
                            if (produtosImportar.Count > 0 || produtosCodigoBarrasImportar.Count > 0 || produtosPrecosImportar.Count > 0 || produtosPrecosMovimentacoesImportar.Count > 0 || produtosEstoqueImportar.Count > 0 || produtosICMSImportar.Count > 0 || db.ChangeTracker.HasChanges())
                                tasks.Add(this.CriaPersistenciaEntidadesProdutos(db, ref produtosImportar, ref produtosCodigoBarrasImportar, ref produtosPrecosImportar, ref produtosPrecosMovimentacoesImportar, ref produtosEstoqueImportar, ref produtosICMSImportar));
                            #endregion
                        }

                        // Held at 99 until every batch task finishes, matching the cap applied
                        // inside the loop.
                        AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, "Finalizando importação", 99, "");

                        // If any batch save throws, the exception surfaces here and is reported by
                        // the catch blocks below.
                        await Task.WhenAll(tasks);

                        AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, statusProgresso.StatusAtual, 100, "Produtos importados com sucesso!");
                    }
                    catch (RegraDeNegocioException ex)
                    {
                        // A failure here resets the percentage to 0 and puts the error in the
                        // message, with HTML tags stripped for business errors.
                        AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, string.Empty, 0, $"Erro: {ex.Message.RetirarTagHtml()}");
                    }
                    catch (Exception ex)
                    {
                        AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, string.Empty, 0, $"Erro: {ex.Message}");
                    }
                }
                finally
                {
                    // reader is set only once the file has been opened, so the temporary file is
                    // deleted only in that case. If opening fails, it stays in place.
                    if (reader != null)
                    {
                        reader.Close();
                        reader.Dispose();
                        ArquivosHelper.DeletarArquivo("~/Arquivos/Temp/", nameFileTemp, contexto);
                    }
                    // Reservation and change detection are restored on the contexts held at this
                    // point, which after a batch are the newest instances.
                    LiberaTabelas();
                    db.Configuration.AutoDetectChangesEnabled = true;
                    db2.Configuration.AutoDetectChangesEnabled = true;
                }

            }
            catch (Exception ex)
            {
                // Last resort for failures outside the inner blocks; if writing the progress fails
                // as well, the error is dropped.
                try
                {
                    AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, string.Empty, 0, $"Erro: {ex.Message}");
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// Matches the description without regard to case and the parent code exactly. null and 0
        /// are different parents, so a top-level group created under 0 is not found by a lookup
        /// under null.
        /// </summary>
        private Repositorio.ModelERP.TAB_ProdutosGrupos RetornaGrupo(string descricao, int? codGrupoPai, List<Repositorio.ModelERP.TAB_ProdutosGrupos> produtosGrupos)
        {
            return produtosGrupos.Where(g => g.Descricao.ToLower().Equals(descricao.ToLower()) && g.CodGrupoPai == codGrupoPai).FirstOrDefault();
        }

        /// <summary>
        /// Creates a group under the given parent and saves it twice. The first save inserts the
        /// row. AjustaNivel then fills Nivel, and a second save stores it. Because each group is
        /// saved at once, the next GetNext call sees its code.
        /// </summary>
        private Repositorio.ModelERP.TAB_ProdutosGrupos CadastrarGrupo(string descricao, int? codGrupoPai, HttpContext contexto)
        {
            StatusProgresso statusProgresso = new StatusProgresso();
            db2.Context = contexto;

            Repositorio.ModelERP.TAB_ProdutosGrupos grupo = new TAB_ProdutosGrupos();
            grupo.Cod = repGrup.GetNext(x => x.Cod);
            grupo.Descricao = descricao;
            grupo.CodGrupoPai = codGrupoPai;
            grupo.Familia = "00";
            grupo.Validar(TipoDeValidacao.Cadastrar, db2);
            grupo.NivelPosicao = 0;
            db2.TAB_ProdutosGrupos.Add(grupo);
            db2.SaveChanges();
            grupo.AjustaNivel();
            // Marked as modified by hand because automatic change detection is off on db2.
            db2.Entry(grupo).Property(x => x.Nivel).IsModified = true;
            db2.SaveChanges();


            return grupo;
        }

        /// <summary>
        /// Reuses a stored category whose description matches exactly. Otherwise it creates one
        /// with the next code, validates it for import and saves it at once.
        /// </summary>
        private Repositorio.ModelERP.TAB_Categorias CadastrarCategoria(string descricao, HttpContext contexto)
        {
            StatusProgresso statusProgresso = new StatusProgresso();
            db2.Context = contexto;

            Repositorio.ModelERP.TAB_Categorias categoria = db2.TAB_Categorias.Where(x => x.Descricao.Equals(descricao)).FirstOrDefault();
            if (categoria == null)
            {
                categoria = new TAB_Categorias();
                categoria.Cod = repCategoria.GetNext(x => x.Cod);
                categoria.Descricao = descricao;
                categoria.Validar(TipoDeValidacao.Importar, db2);
                db2.TAB_Categorias.Add(categoria);
                db2.SaveChanges();
            }
            return categoria;
        }

        /// <summary>
        /// Same reuse rule as categories, but no code is assigned, so the stored brand gets its
        /// code from the database.
        /// </summary>
        private Repositorio.ModelERP.TAB_ProdutosMarcas CadastrarMarca(string descricao, HttpContext contexto)
        {
            StatusProgresso statusProgresso = new StatusProgresso();
            db2.Context = contexto;

            Repositorio.ModelERP.TAB_ProdutosMarcas marca = db2.TAB_ProdutosMarcas.Where(x => x.Descricao.Equals(descricao)).FirstOrDefault();
            if (marca == null)
            {
                marca = new TAB_ProdutosMarcas();
                marca.Descricao = descricao;
                marca.Validar(TipoDeValidacao.Importar, db2);
                db2.TAB_ProdutosMarcas.Add(marca);
                db2.SaveChanges();
            }
            return marca;
        }

        /// <summary>
        /// Reuses a stored unit with the same abbreviation, or creates one with the next code. When
        /// no description is given, a few common abbreviations receive a fixed description, and any
        /// other abbreviation is saved with an empty description.
        /// </summary>
        private TAB_ProdutosUnidades CadastrarUnidadeMedida(string sigla, string descricao, HttpContext contexto)
        {
            StatusProgresso statusProgresso = new StatusProgresso();
            db2.Context = contexto;

            TAB_ProdutosUnidades unidadeMedida = db2.TAB_ProdutosUnidades.Where(x => x.Sigla.Equals(sigla)).FirstOrDefault();
            if (unidadeMedida == null)
            {
                unidadeMedida = new TAB_ProdutosUnidades();
                unidadeMedida.Cod = repUnidMed.GetNext(x => x.Cod);
                unidadeMedida.Descricao = descricao;
                unidadeMedida.Sigla = sigla;

                if (string.IsNullOrEmpty(unidadeMedida.Descricao))
                {
                    switch (unidadeMedida.Sigla)
                    {
                        case "CX": unidadeMedida.Descricao = "CAIXA"; break;
                        case "UN": unidadeMedida.Descricao = "UNIDADE"; break;
                        case "KG": unidadeMedida.Descricao = "QUILO"; break;
                        case "PC": unidadeMedida.Descricao = "PACOTE"; break;
                        case "BD": unidadeMedida.Descricao = "BALDE"; break;
                        case "SC": unidadeMedida.Descricao = "SACO"; break;
                        case "GL": unidadeMedida.Descricao = "GALAO"; break;
                        case "LT": unidadeMedida.Descricao = "LITRO"; break;
                        case "GR": unidadeMedida.Descricao = "GRAMAS"; break;
                    }
                }

                unidadeMedida.Validar(TipoDeValidacao.Importar, db2);
                db2.TAB_ProdutosUnidades.Add(unidadeMedida);
                db2.SaveChanges();
            }
            return unidadeMedida;
        }

        /// <summary>
        /// Links a supplier that exists in TAB_Clientes to the product, with the next code from
        /// repForn. The link is only added to db and is saved with the batch that saves that
        /// context, unless persisteEntidade is true. A missing supplier raises a business error
        /// naming the code and the product.
        /// </summary>
        private void GravaFornecedor(TAB_Produtos produto, int codClienteFornecedor, bool persisteEntidade = false)
        {
            if (codClienteFornecedor > 0)
            {
                if (db.TAB_Clientes.Where(x => x.Cod == codClienteFornecedor).Any())
                {
                    TAB_ProdutosFornecedores produtofornecedor = new TAB_ProdutosFornecedores();
                    produtofornecedor.Cod = repForn.GetNext(x => x.Cod);
                    produtofornecedor.CodProdutos = produto.Cod;
                    produtofornecedor.CodClientes = codClienteFornecedor;
                    produtofornecedor.CodUsuarios = null;

                    db.TAB_ProdutosFornecedores.Add(produtofornecedor);
                    if (persisteEntidade)
                        db.SaveChanges();
                }
                else
                {
                    throw new RegraDeNegocioException(string.Format("Fornecedor {0} não cadastrado no produto {1}", codClienteFornecedor, produto.Descricao));
                }

            }
        }

        /// <summary>
        /// Reloads the session's progress object, overwrites its status, percentage and message,
        /// and stores it back. Passing it by ref keeps the caller on the latest object, so later
        /// log lines land on what is stored.
        /// </summary>
        private void AtualizaStatusProgresso(ref StatusProgresso statusProgresso, string guidSessao, HttpContext contexto, string status, int percentual = 0, string mensagem = "")
        {
            statusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
            statusProgresso.StatusAtual = status;
            statusProgresso.Percentual = percentual;
            statusProgresso.Mensagem = mensagem;

            ProgressBar.AtualizaStatusProgresso(guidSessao, statusProgresso, contexto);
        }

        /// <summary>
        /// Under AtualizarImportar, an existing price for the product and type is found in the
        /// cache and updated in place. Otherwise a new price is queued. The stored price is rounded
        /// to four places. A price movement with the unrounded value, the session user and the
        /// current time is always queued.
        /// </summary>
        private void GravarProdutosPrecos(Acao acao, int codProdutos, int codProdutosPrecosTipos, decimal preco, List<Repositorio.ModelERP.TAB_ProdutosPrecos> produtosPrecos, ref List<Repositorio.ModelERP.TAB_ProdutosPrecos> produtosPrecosImportar, ref List<TAB_ProdutosPrecosMovimentacoes> produtosPrecosMovimentacoesImportar)
        {
            TipoDeValidacao validacao = TipoDeValidacao.Cadastrar;
            TAB_ProdutosPrecos produtoPrecos = null;

            if (acao == Acao.AtualizarImportar)
                produtoPrecos = produtosPrecos.Where(x => x.CodProdutos == codProdutos && x.CodProdutosPrecosTipos == codProdutosPrecosTipos).Select(x => x).FirstOrDefault();

            if (produtoPrecos == null)
            {
                produtoPrecos = new TAB_ProdutosPrecos();
                produtoPrecos.CodProdutosPrecosTipos = codProdutosPrecosTipos;
            }
            else
                validacao = TipoDeValidacao.Atualizar;

            produtoPrecos.CodProdutos = codProdutos;
            produtoPrecos.CodUsuarios = null;
            produtoPrecos.Preco = Evvavex.Util.ConversorHelper.Round(preco, 4);
            produtoPrecos.DataUltimaAlteracao = DateTime.Now;

            // Fails when the cache already holds another price row for the same product and type.
            if (produtosPrecos.Where(x => x.Cod != produtoPrecos.Cod && x.CodProdutos == codProdutos && x.CodProdutosPrecosTipos == codProdutosPrecosTipos).FirstOrDefault() != null)
                throw new RegraDeNegocioException($"Preço {codProdutosPrecosTipos} já cadastrado no produto {codProdutos}.");

            produtoPrecos.Validar(validacao, db, false);

            if (validacao == TipoDeValidacao.Cadastrar)
                produtosPrecosImportar.Add(produtoPrecos);
            else
                db.Entry(produtoPrecos).State = EntityState.Modified;

            produtosPrecosMovimentacoesImportar.Add(new TAB_ProdutosPrecosMovimentacoes()
            {
                CodProdutos = codProdutos,
                CodProdutosPrecosTipos = codProdutosPrecosTipos,
                Preco = preco,
                CodUsuarios = db.SessionUser.Cod,
                Data = DateTime.Now
            });
        }

        /// <summary>
        /// Writes one ICMS row for the given UF from columns 29 to 33: CST, CSOSN, base, rate and
        /// MVA. An existing row under AtualizarImportar keeps its own code; a new row uses the code
        /// passed in.
        /// </summary>
        private void GravarProdutosICMS(Acao acao, int cod, int codProdutos, string UF, string[] vetLinha, List<Repositorio.ModelERP.TAB_ProdutosICMS> produtosICMS, ref List<Repositorio.ModelERP.TAB_ProdutosICMS> produtosICMSImportar)
        {
            TipoDeValidacao validacao = TipoDeValidacao.Cadastrar;
            TAB_ProdutosICMS produtoICMS = null;

            if (acao == Acao.AtualizarImportar)
                produtoICMS = produtosICMS.Where(x => x.CodProdutos == codProdutos && x.UF == UF).Select(x => x).FirstOrDefault();

            if (produtoICMS == null)
            {
                produtoICMS = new TAB_ProdutosICMS();
                produtoICMS.Cod = cod;
            }
            else
                validacao = TipoDeValidacao.Atualizar;

            produtoICMS.CodProdutos = codProdutos;
            produtoICMS.UF = UF;
            produtoICMS.CST = vetLinha[29].Trim();
            produtoICMS.CSOSN = vetLinha[30].Trim();
            produtoICMS.Aliquota = UtilImportador.ConversorHelper.Decimal(vetLinha[32]);
            produtoICMS.Base = UtilImportador.ConversorHelper.Decimal(vetLinha[31]);
            produtoICMS.MVA = UtilImportador.ConversorHelper.Decimal(vetLinha[33]);
            // Fails when the cache holds another ICMS row for the same product and UF.
            if (produtosICMS.Where(x => x.Cod != produtoICMS.Cod && x.CodProdutos == codProdutos && x.UF == UF).Any())
                throw new RegraDeNegocioException($"Já existe um registro para a UF {UF}, Produto {codProdutos}.");

            produtoICMS.Validar(validacao, db, false);

            if (validacao == TipoDeValidacao.Cadastrar)
                produtosICMSImportar.Add(produtoICMS);
            else
                db.Entry(produtoICMS).State = EntityState.Modified;
        }

        /// <summary>
        /// Copies the six pending lists, starts a background save on the copies, then clears the
        /// originals so the loop can fill them again. The given db belongs to that task from then
        /// on, since a DbContext must not be used by two threads at once.
        /// </summary>
        private Task CriaPersistenciaEntidadesProdutos(DataBaseEntities db, ref List<TAB_Produtos> produtosImportar,
            ref List<TAB_ProdutosCodigoBarra> produtosCodigoBarrasImportar,
            ref List<TAB_ProdutosPrecos> produtosPrecosImportar,
            ref List<TAB_ProdutosPrecosMovimentacoes> produtosPrecosMovimentacoesImportar,
            ref List<TAB_ProdutosEstoque> produtosEstoqueImportar,
            ref List<TAB_ProdutosICMS> produtosICMSImportar)
        {
            List<TAB_Produtos> produtosImportarClone = new List<TAB_Produtos>(produtosImportar);
            List<TAB_ProdutosCodigoBarra> produtosCodigoBarrasImportarClone = new List<TAB_ProdutosCodigoBarra>(produtosCodigoBarrasImportar);
            List<TAB_ProdutosPrecos> produtosPrecosImportarClone = new List<TAB_ProdutosPrecos>(produtosPrecosImportar);
            List<TAB_ProdutosPrecosMovimentacoes> produtosPrecosMovimentacoesImportarClone = new List<TAB_ProdutosPrecosMovimentacoes>(produtosPrecosMovimentacoesImportar);
            List<TAB_ProdutosEstoque> produtosEstoqueImportarClone = new List<TAB_ProdutosEstoque>(produtosEstoqueImportar);
            List<TAB_ProdutosICMS> produtosICMSImportarClone = new List<TAB_ProdutosICMS>(produtosICMSImportar);
           
            Task task = Task.Run(() => PersisteEntidadesProdutos(db, produtosImportarClone, produtosCodigoBarrasImportarClone, produtosPrecosImportarClone, produtosPrecosMovimentacoesImportarClone, produtosEstoqueImportarClone, produtosICMSImportarClone));

            produtosImportar.Clear();
            produtosCodigoBarrasImportar.Clear();
            produtosPrecosImportar.Clear();
            produtosPrecosMovimentacoesImportar.Clear();
            produtosEstoqueImportar.Clear();
            produtosICMSImportar.Clear();

            return task;
        }

        /// <summary>
        /// Adds every non-empty list to the context and calls SaveChanges once. That call also
        /// stores whatever else the context already tracks, such as products marked Modified,
        /// supplier links and price or ICMS updates.
        /// </summary>
        private void PersisteEntidadesProdutos(DataBaseEntities db, List<TAB_Produtos> produtosImportar,
            List<TAB_ProdutosCodigoBarra> produtosCodigoBarrasImportar,
            List<TAB_ProdutosPrecos> produtosPrecosImportar,
            List<TAB_ProdutosPrecosMovimentacoes> produtosPrecosMovimentacoesImportar,
            List<TAB_ProdutosEstoque> produtosEstoqueImportar,
            List<TAB_ProdutosICMS> produtosICMSImportar)
        {
            if (produtosImportar != null && produtosImportar.Count > 0)
                db.TAB_Produtos.AddRange(produtosImportar);
            if (produtosCodigoBarrasImportar != null && produtosCodigoBarrasImportar.Count > 0)
                db.TAB_ProdutosCodigoBarra.AddRange(produtosCodigoBarrasImportar);
            if (produtosPrecosImportar != null && produtosPrecosImportar.Count > 0)
                db.TAB_ProdutosPrecos.AddRange(produtosPrecosImportar);
            if (produtosPrecosMovimentacoesImportar != null && produtosPrecosMovimentacoesImportar.Count > 0)
                db.TAB_ProdutosPrecosMovimentacoes.AddRange(produtosPrecosMovimentacoesImportar);
            if (produtosEstoqueImportar != null && produtosEstoqueImportar.Count > 0)
                db.TAB_ProdutosEstoque.AddRange(produtosEstoqueImportar);
            if (produtosICMSImportar != null && produtosICMSImportar.Count > 0)
                db.TAB_ProdutosICMS.AddRange(produtosICMSImportar);
            db.SaveChanges();
        }

        /// <summary>
        /// Reserves the product-related tables, passing db by ref, before the import writes to
        /// them.
        /// </summary>
        private void ReservaTabelas()
        {
            List<string> tabelas = new List<string>()
            {
                "TAB_Produtos",
                "TAB_ProdutosCodigoBarra",
                "TAB_ProdutosFornecedores",
                "paf_TAB_Evidencia",
                "TAB_ProdutosPrecos",
                "TAB_ProdutosPrecosMovimentacoes",
                "TAB_ProdutosEstoque",
                "TAB_Kardex",
                "TAB_KardexHistoricosCustos",
                "TAB_ProdutosICMS"
            };
            TabelasEmUso.Reservar(ref db, tabelas, 0, 300);
        }

        /// <summary>
        /// Releases the reservation on the current db.
        /// </summary>
        private void LiberaTabelas()
        {
            TabelasEmUso.Liberar(ref db, 0);
        }
    }
}
