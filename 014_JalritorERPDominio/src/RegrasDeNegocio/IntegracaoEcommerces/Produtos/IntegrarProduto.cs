/*
 * Sends selected ERP products, with their variants, catalog entries and images, to one configured
 * e-commerce store and records what the store sends back. Integrar checks the selection, loads
 * products, variants and catalogs through query classes, builds each remote product with
 * PopulaProdutoIntegrar, calls the store client, and then hands the result to
 * GravaRetornosProdutoIntegrado. That step saves the returned integration codes, or removes links,
 * and collects error text. The instance keeps one database context and the store row loaded in the
 * constructor, and ProdutosECommerceIntegrado carries the saved product record from the product
 * step to its variant, image and final stamping steps. A failure on one product does not stop the
 * loop; all failures are gathered and raised as one warning at the end.
 */
using Evvavex.Util;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Anuncios;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Anuncios.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Produto;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Produto.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoVariante;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoVariante.Entidades;
using Jalritor.Integracoes.ECommerces;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.IO;
using System.Linq;
using System.Web;
using System.Web.Management;
using System.Web.UI.WebControls;
using ECommerceProduto = Jalritor.Integracoes.ECommerces.Entidades.Produto;
using TipoECommerce = Jalritor.ERP.Dominio.Repositorio.ModelERP.TipoECommerce;
using TipoECommerceIntegracao = Jalritor.Integracoes.ECommercesDelivery.Entidades.TipoECommerce;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos
{
    using Integracoes = Jalritor.Integracoes;
    public class IntegrarProduto
    {
/// <summary>
/// Shared by every query and save in the instance, so all tracked changes from one Integrar call
/// are committed by the same SaveChanges calls.
/// </summary>
private DataBaseEntities _db;
        /// <summary>
        /// Connection settings for the store client. It is also the source of the Mercado Livre
        /// token values copied back to the database in GravaRetornosProdutoIntegrado.
        /// </summary>
        private ECommerceConfiguracao eCommerceConfiguracao;
        /// <summary>
        /// Product-store record saved by the latest GravaRetornosProdutoIntegrado call, or null
        /// when that save failed. Its variant and image rows attach to it through the navigation
        /// property.
        /// </summary>
        private TAB_ProdutosECommerce ProdutosECommerceIntegrado;
        /// <summary>
        /// Store label inserted into the "not linked with your store" error messages; it is an
        /// empty string when the caller gives none.
        /// </summary>
        private string LojaIntegrar;
        /// <summary>
        /// Store row looked up once in the constructor. Its Tipo and option flags choose most of
        /// the branches below.
        /// </summary>
        private TAB_ECommerce Ecommerce;
        /// <summary>
        /// True only for the single store type tested in the constructor. It turns on the grade
        /// check in Integrar before anything is sent.
        /// </summary>
        private bool ecommercePossuiConfiguracaoEnviarGrade;

        /// <summary>
        /// When no context is passed, the instance creates its own; otherwise all reads and writes
        /// join the caller's context and its pending changes.
        /// </summary>
        public IntegrarProduto(ECommerceConfiguracao eCommerceConfiguracao, DataBaseEntities db = null, string integrarCom = "")
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();

            this.eCommerceConfiguracao = eCommerceConfiguracao;
            LojaIntegrar = integrarCom;
            // The store row is looked up once here, so every later branch uses the values read at
            // construction time.
            Ecommerce = new ECommerce.PesquisarECommerce(db).Pesquisar(eCommerceConfiguracao.Cod);
            ecommercePossuiConfiguracaoEnviarGrade = Ecommerce.Tipo == TipoECommerce.NuvemShop;
        }

        /// <summary>
        /// Integrates a batch of product filters with one store. It processes every product before
        /// throwing, so a product that fails does not roll back the links saved for earlier
        /// products in the same call.
        /// </summary>
        public void Integrar(int codECommerce, List<FiltrosProdutosIntegrar> produtos, OrigemIntegracao origem, bool excluir = false, 
            MV_ProdutosCamposEspecificos camposEspecificos = null, bool? integrarApenasCatalogos = null)
        {
            // Accumulators for the whole batch: a failure flag, the last product's error text,
            // product codes skipped for lack of registration data, and grade labels for the same
            // case.
            bool excecaoLancada = false; string errosIntegracao = string.Empty; var codProdutosSemDadosCadastrais = new List<int>(); var grade = new List<string>();

            if (codECommerce == 0)
                throw new RegraDeNegocioException("Selecione o e-commerce que deseja integrar.",
                                                   new AttributeValidation("CodECommerce", Util.TypeNotificator.Error, 0));

            // Limits the batch to 25 distinct product codes; one store type sets the limit to 0,
            // which switches the check off. Example: 30 filter entries spread over 20 distinct Cod
            // values pass, while 26 distinct codes are rejected.
            var quantidadeMaximaProdutosIntegrar = 25;
            if (Ecommerce.Tipo == TipoECommerce.TrayCommerce)
            {
                quantidadeMaximaProdutosIntegrar = 0;
            }
            //Obtem produtos únicos
            if (quantidadeMaximaProdutosIntegrar > 0 && produtos.Select(x => x.Cod).Distinct().Count() > quantidadeMaximaProdutosIntegrar)
                throw new RegraDeNegocioException("Podem ser selecionados no máximo 25 diferentes produtos.");

            // Runs after the limit check, so an empty list reaches this message, since 0 distinct
            // codes never exceeds the limit.
            if (produtos.Count == 0)
                throw new RegraDeNegocioException("Nenhum produto selecionado!");

            var consultaProdutos = new ConsultaProdutosIntegrar(Ecommerce, _db);
            var produtosIntegrar = consultaProdutos.Consultar(produtos, 0, quantidadeMaximaProdutosIntegrar);
            var variantesIntegrar = new List<MV_ProdutosVarianteIntegrar>();

            // On import the filter list is passed by ref and may be replaced. Products were
            // already queried above, but variants, catalogs and the later filters use the list as
            // changed here.
            if (origem == OrigemIntegracao.Importacao)
                consultaProdutos.VerificaProdutosExcluir(ref produtos);

            variantesIntegrar = new ConsultaProdutosVariantesIntegrar(Ecommerce.Cod, _db).CarregarDados(produtos, excluir);

            if (Ecommerce.Tipo == TipoECommerce.MercadoLivre || Ecommerce.Tipo == TipoECommerce.Magento_2_0)
            {
                // Marks a variant for grade update when its product code is in the filter list and
                // its grade code appears in any filter entry, not necessarily the same entry.
                // Example: filters (10,3) and (20,5) also mark variant (10,5).
                // PopulaProdutoIntegrar reads GradeAtualizacao to decide variant deletion for
                // these two store types.
                variantesIntegrar.Where(x => produtos.Where(y => y.Cod == x.CodProdutos).Select(y => y.Cod).ToList().Contains(x.CodProdutos) &&
                                             produtos.Select(y => y.CodProdutoGradeTipo).ToList().Contains(x.CodProdutosGradeTipo))
                                             .ToList().ForEach(x => x.GradeAtualizacao = true);
            }
            var produtosCatalogosIntegrar = new ConsultaProdutosCatalogosIntegrar(Ecommerce.Cod, _db).CarregarDados(produtos);
            // The catalog-only flag is copied only when the caller gave a value and catalog rows
            // exist. Only products that have at least one catalog row receive it; the others keep
            // the value loaded from the database.
            if (integrarApenasCatalogos != null && produtosCatalogosIntegrar.Count > 0 && Ecommerce.Tipo == TipoECommerce.MercadoLivre)
            {
                produtosIntegrar.ForEach(prod =>
                {
                    if (produtosCatalogosIntegrar.Select(x => x.CodProdutos).Contains(prod.Cod))
                        prod.IntegrarApenasCatalogos = integrarApenasCatalogos;
                }
            );
            }

            // One store client serves every product in the loop.
            IECommerce eCommerce = new Integracoes.ECommerces.ECommerces(eCommerceConfiguracao);

            foreach (MV_ProdutosIntegrar prodIntegrar in produtosIntegrar)
            {
                var produto = PopulaProdutoIntegrar(prodIntegrar, variantesIntegrar, produtosCatalogosIntegrar, excluir);

                // Grade validation runs only for the flagged store type and only when not
                // deleting. A product that fails is never sent.
                if(ecommercePossuiConfiguracaoEnviarGrade && !excluir)
                {
                    string isValid = ValidarEnviarGrade(produto, origem);
                    if (!string.IsNullOrEmpty(isValid))
                    {
                        // Marks the batch as failed. The message is saved right away, and only
                        // when the product already has a remote code; otherwise only the generic
                        // message at the end reports it.
                        excecaoLancada = true;
                        if((produto.CodigoProdutoIntegracao ?? "") != "")
                            GravarMensagemErroProdutosEcommerce(produto.CodProdutosEcommerce, isValid, true);
                        continue;
                    }
                }

                // The caller's specific fields replace the loaded category codes in every case,
                // but replace ad type and category attributes only when not deleting.
                if (camposEspecificos != null)
                {
                    produto.CodigoCategoriasIntegracao = camposEspecificos.CodigoCategoriasIntegracao;
                    if (!excluir)
                    {
                        produto.TipoAnuncioIntegracao = camposEspecificos.TipoAnuncioIntegracao;
                        produto.JsonAtributosCategoria = camposEspecificos.JsonAtributosCategoria;
                    }
                }

                (from item in produto.Variantes
                 from filtro in produtos.Where(x => produtos.Select(y => y.CodProdutoGradeTipo).Contains(x.CodProdutoGradeTipo))
                 where string.IsNullOrEmpty(item.CodigoVarianteIntegracao)
                 select item)
                    .ForEach(i => { i.Excluir = false; produto.Excluir = false; });

                // The client returns the product with remote codes and per-item MensagemErro
                // values filled in. GravaRetornosProdutoIntegrado and the checks below read these.
                produto = eCommerce.IntegrarProduto(produto);

                // On import with the "do not update registration data" option, a deletion aborts
                // the whole call at once. Products handled earlier in the loop keep what was
                // already saved for them.
                if (eCommerceConfiguracao.NaoAtualizarDadosCadastrais && origem == OrigemIntegracao.Importacao)
                {
                    if (produto.Excluir)
                        throw new RegraDeNegocioException("E-commerce configurado para não integrar dados cadastrais, não é possível excluir produtos.");

                    // A product that still has no remote code after the call is listed here. It is
                    // then skipped by the recording step below, so no link or error is stored for
                    // it.
                    if (string.IsNullOrEmpty(produto.CodigoProdutoIntegracao))
                        codProdutosSemDadosCadastrais.Add(produto.Cod);

                    foreach (var variante in produto.Variantes)
                    {
                        // Each variant of a known product that came back without a remote code is
                        // listed as "Prod: code - column/row", for example "Prod: 15 - M/Azul".
                        if (string.IsNullOrWhiteSpace(variante.CodigoVarianteIntegracao) && variante.CodProdutos > 0)
                        {
                            grade.Add($@"Prod: {variante.CodProdutos} - {variante.Coluna}/{variante.Linha}");
                        }
                    }
                }
                // Ads are integrated only when the catalog-only option is explicitly false; null
                // does not trigger this. The ad errors are attached to the product so the
                // recording step adds them to its error text.
                if (Ecommerce.Tipo == TipoECommerce.MercadoLivre && integrarApenasCatalogos == false)
                {
                    var produtosAnuncioEcommerce = new ConsultarAnuncios(_db).CarregaDados(prodIntegrar.CodProdutosEcommerce, "", SortDirection.Ascending, "").ToList();
                    produto.MensagemErroAnuncios = new IntegrarAnuncio(eCommerceConfiguracao).Integrar(produtosAnuncioEcommerce, produtos, excluir, camposEspecificos);
                }
                if (!codProdutosSemDadosCadastrais.Contains(produto.Cod))
                    errosIntegracao = GravaRetornosProdutoIntegrado(produto);

                // Once any product fails, the flag stays true; later successful products cannot
                // clear it.
                if (!excecaoLancada)
                {
                    excecaoLancada = !string.IsNullOrEmpty(errosIntegracao);
                }
            }

            // The final message joins the skipped products, the skipped grades and one generic
            // failure notice. It is thrown as a warning only when at least one of them applies.
            string exceptionMessage = "";
            if (codProdutosSemDadosCadastrais.Count > 0)
            {
                exceptionMessage += $@"E-commerce configurado para não integrar dados cadastrais. Produtos: [{string.Join(",", codProdutosSemDadosCadastrais)}]{Environment.NewLine}";
            }

            if (grade.Count > 0)
            {
                exceptionMessage += $@"E-commerce configurado para não integrar dados cadastrais. Grades: [{string.Join(",", grade)}]{Environment.NewLine}";
            }

            if (excecaoLancada)
            {
                // The wording differs by origin: import points to the product list, and other
                // origins point to the integration screen.
                if (origem == OrigemIntegracao.Importacao)
                    exceptionMessage += "Ocorreu um erro na integração dos produtos. Verifique o erro na listagem de produtos para obter mais informações.";
                else
                    exceptionMessage += "Ocorreu um erro na integração dos produtos. Acesse a tela de integração de e-commerces e verifique o erro na listagem de produtos para obter mais informações.";
            }

            if (!string.IsNullOrWhiteSpace(exceptionMessage))
                throw new RegraDeNegocioException(exceptionMessage).asWarning();
        }

        /// <summary>
        /// Maps one loaded product row, its variants and catalog rows into the client's product
        /// entity. Integrar calls it with anuncio false; the flag switches the deletion check to ad
        /// variant rows. It also queries the database for deletion counts and images, and reads
        /// image files from disk.
        /// </summary>
        public ECommerceProduto PopulaProdutoIntegrar(MV_ProdutosIntegrar produtoIntegrar, List<MV_ProdutosVarianteIntegrar> variantesIntegrar,
                                                      List<MV_ProdutosCatalogosIntegrar> catalogosIntegrar, bool excluir, bool anuncio = false)
        {
            var produto = new ECommerceProduto();
            var imagem = new ProdutoImagem();
            // Packaging mode applies only when the store option is on and the product has a
            // positive package size. In that mode stock is counted in packages and prices are per
            // package.
            var controlaQuantidadeEmbalagens = eCommerceConfiguracao.UtilizarControleQuantidadeEmbalagemPedidoPortalCliente.GetValueOrDefault() && produtoIntegrar.QuantidadeProdutosEmbalagem.GetValueOrDefault() > 0;

            produto.Cod = produtoIntegrar.Cod;
            produto.CodProdutosGrupos = produtoIntegrar.CodProdutosGrupos;
            // The store-specific description wins when it is not blank. A reference prefix is
            // added afterwards, giving e.g. "A123 - Camiseta".
            produto.Nome = !string.IsNullOrWhiteSpace(produtoIntegrar.DescricaoEcommerce) ? produtoIntegrar.DescricaoEcommerce : produtoIntegrar.Nome;
            if (Ecommerce.ConcatenarReferenciaDescricaoProdutos)
                produto.Nome = $@"{produtoIntegrar.Referencia} - {produto.Nome}";
            if (Ecommerce.EnviarReferenciaProduto || Ecommerce.Tipo == TipoECommerce.Hub2b || Ecommerce.Tipo == TipoECommerce.VNDA || Ecommerce.Tipo == TipoECommerce.Mercos)
                produto.Referencia = produtoIntegrar.Referencia;
            // Example: 53 units available with 12 per package gives Math.Floor(53 / 12) = 4
            // packages.
            if (controlaQuantidadeEmbalagens)
                produto.QuantidadeEstoque = Math.Floor(produtoIntegrar.Disponivel / produtoIntegrar.QuantidadeProdutosEmbalagem.GetValueOrDefault(1));
            else
                produto.QuantidadeEstoque = produtoIntegrar.Disponivel;
            // For this store type, negative stock is sent as 0.
            if (Ecommerce.Tipo == TipoECommerce.MercadoLivre)
                produto.QuantidadeEstoque = produto.QuantidadeEstoque < 0 ? 0 : produto.QuantidadeEstoque;
            produto.PalavrasChaves = produtoIntegrar.PalavrasChaves;
            produto.Texto = !string.IsNullOrWhiteSpace(produtoIntegrar.TextoProdutosECommerce) ? produtoIntegrar.TextoProdutosECommerce : produtoIntegrar.Texto;
            produto.Ativo = produtoIntegrar.Ativo;
            produto.UrlVideoProdutosECommerce = produtoIntegrar.UrlVideoProdutosECommerce;
            produto.CodigoCategoriasIntegracaoAdicionais = produtoIntegrar.CodigoCategoriasIntegracaoAdicionais;
            produto.Modelo = produtoIntegrar.Modelo;
            produto.ItensInclusos = produtoIntegrar.ItensInclusos;
            // The replenishment time is sent only when the option is on and available stock is at
            // or below the minimum stock. Otherwise the field is left unset.
            if (Ecommerce.UtilizaPrazoEnvioEstoqueMinimo && (produtoIntegrar.Disponivel <= produtoIntegrar.EstoqueMinimo))
                produto.TempoReposicao = produtoIntegrar.TempoReposicao;

            if (controlaQuantidadeEmbalagens)
            {
                // This changes the loaded row in place, so any later reader of produtoIntegrar
                // sees per-package prices. Example: 2.50 per unit with 12 per package becomes
                // 30.00.
                produtoIntegrar.Preco *= produtoIntegrar.QuantidadeProdutosEmbalagem.GetValueOrDefault(1);
                produtoIntegrar.PrecoPromocao *= produtoIntegrar.QuantidadeProdutosEmbalagem.GetValueOrDefault(1);
            }
            produto.Preco = produtoIntegrar.Preco;
            produto.PrecoPromocao = produtoIntegrar.PrecoPromocao;

            if (produtoIntegrar.ProdutosPrecos.Count > 0)
            {
                // Each extra price table keeps its integration id, and its price is multiplied by
                // the package size the same way as the main price.
                produto.Precos = produtoIntegrar.ProdutosPrecos.Select(p => new ProdutoPreco
                {
                    CodigoTabelaIntegracao = p.IntegracaoID,
                    Preco = controlaQuantidadeEmbalagens ? p.Preco * produtoIntegrar.QuantidadeProdutosEmbalagem.GetValueOrDefault(1) : p.Preco
                }).ToList();
            }

            produto.CodigoBarra = produtoIntegrar.CodigoBarra;
            produto.Peso = produtoIntegrar.Peso;
            produto.Largura = produtoIntegrar.Largura;
            produto.Altura = produtoIntegrar.Altura;
            produto.Comprimento = produtoIntegrar.Comprimento;
            produto.CodigoProdutoIntegracao = produtoIntegrar.CodigoProdutoIntegracao;
            produto.CodProdutosEcommerce = produtoIntegrar.CodProdutosEcommerce;
            produto.QuantidadeVariantes = produtoIntegrar.QuantidadeVariantes;
            produto.CodigoGradeIntegracao = produtoIntegrar.CodigoGradeIntegracao;
            produto.Marca = produtoIntegrar.Marca;
            produto.CodigoMarcaMagaZord = produtoIntegrar.CodigoMarcaMagaZord;
            produto.CodigoCategoriasIntegracao = produtoIntegrar.CodigoCategoriasIntegracao;
            produto.TipoAnuncioIntegracao = produtoIntegrar.TipoAnuncioIntegracao;
            produto.JsonAtributosCategoria = produtoIntegrar.JsonAtributosCategoria;
            produto.StatusAnuncioIntegracao = produtoIntegrar.StatusAnuncioIntegracao;
            produto.CodUnidadeMedida = produtoIntegrar.CodUnidadeMedida;
            produto.SiglaUnidadeMedida = produtoIntegrar.SiglaUnidadeMedida;
            produto.DescricaoUnidadeMedida = produtoIntegrar.DescricaoUnidadeMedida;
            produto.NCM = produtoIntegrar.NCM;
            produto.CEST = produtoIntegrar.CEST;
            produto.Garantia = produtoIntegrar.Garantia;
            produto.TipoGarantia = (int?)produtoIntegrar.TipoGarantia;
            produto.TipoGarantiaPeriodo = produtoIntegrar.TipoGarantiaPeriodo.RetornaDescricaoDoEnumerado(true);
            produto.TempoGarantia = produtoIntegrar.TempoGarantia;
            produto.IntegrarApenasCatalogos = produtoIntegrar.IntegrarApenasCatalogos;

            // When deleting, the count of the product's linked variant rows in this store decides
            // the outcome. With more than one row, the product itself is kept (Excluir false);
            // with one or none, the product is flagged for deletion. Example: 3 linked rows keep
            // the product.
            if (excluir)
            {
                if (anuncio)
                {
                    // Ad variant rows are joined to their ads and kept only when the ad belongs to
                    // this product's record in this store.
                    var consultaPAinda = _db.TAB_ProdutosEcommerceAnunciosVariantes
                        .Join(_db.TAB_ProdutosEcommerceAnuncios,
                    var => var.CodProdutosEcommerceAnuncios,
                    anEc => anEc.Cod,
                    (var, anEc) => new
                    {
                        var,
                        anEc
                    })
                        .Where(a => _db.TAB_ProdutosECommerce.Where(ecom => ecom.CodProdutos == produto.Cod && ecom.CodECommerce == Ecommerce.Cod).Select(ecom => ecom.Cod).Contains(a.anEc.CodProdutosEcommerce))
                        .Select(a => a.var.Cod);
                    if (consultaPAinda.Count() > 1)
                    {
                        produto.Excluir = false;
                    }
                    else
                    {
                        produto.Excluir = true;
                    }
                }
                else
                {
                    var consultaPAinda = _db.TAB_ProdutosECommerceVariantes
                        .Where(var => _db.TAB_ProdutosECommerce.Where(ecom => ecom.CodProdutos == produto.Cod && ecom.CodECommerce == Ecommerce.Cod).Select(ecom => ecom.Cod).Contains(var.CodProdutosECommerce))
                        .Select(var => var.Cod);
                    if (consultaPAinda.Count() > 1)
                    {
                        produto.Excluir = false;
                    }
                    else
                    {
                        produto.Excluir = true;
                    }
                }
            }
            else
            {
                // When not asked to delete, the row's own Excluir flag still turns the local
                // excluir on. The multiple-link check and the variant flags below then treat the
                // product as a deletion.
                if (produtoIntegrar.Excluir)
                {
                    excluir = true;
                }
                produto.Excluir = produtoIntegrar.Excluir;
            }
            if (excluir)
            {
                // For these two store types, the code counts the ERP records in this store that
                // share the product's remote code. Example: two ERP products mapped to the same
                // remote code give 2, so ExcluirProdutoComMultiplasAssociacoes is false; one
                // record gives true.
                if (Ecommerce.Tipo == TipoECommerce.MagaZord || Ecommerce.Tipo == TipoECommerce.NuvemShop)
                {
                    var cont = _db.TAB_ProdutosECommerce
                        .Where(prodEc => prodEc.CodigoProdutoIntegracao.Equals(produto.CodigoProdutoIntegracao) && prodEc.CodECommerce == Ecommerce.Cod)
                        .Select(prodEc => prodEc.Cod)
                        .Count();
                    produto.ExcluirProdutoComMultiplasAssociacoes = !(cont > 1);
                }
            }

            // Variants are built only when some variant of this product has a grade or an
            // integration code other than the empty string; a null code counts as present. Once
            // built, every variant row of the product is mapped, not only those that meet the
            // test. Otherwise Variantes keeps whatever the entity starts with.
            if (variantesIntegrar.ToList().Where(x => (x.CodProdutos == produtoIntegrar.Cod && (x.CodProdutosGradeTipo > 0 || x.CodigoVarianteIntegracao != string.Empty))).Count() > 0)
            {
                produto.Variantes = variantesIntegrar.Where(@var => @var.CodProdutos == produtoIntegrar.Cod).Select(@var =>
                {
                    var variante = new Integracoes.ECommerces.Entidades.ProdutoVariante();
                    // The "product-grade" key, e.g. "15-7" or "15-0", is split on '-' in
                    // GravaRetornosProdutoIntegrado to recover the grade code when saving or
                    // removing links.
                    variante.Cod = $"{@var.CodProdutos}-{@var.CodProdutosGradeTipo}";
                    variante.CodProdutosGradeTipo = @var.CodProdutosGradeTipo;
                    variante.CodProdutos = @var.CodProdutos;
                    variante.NomeProduto = produtoIntegrar.Nome;
                    variante.DescricaoGrade = @var.DescricaoGrade;
                    variante.DescricaoLinhaGrade = @var.DescricaoLinhaGrade;
                    variante.DescricaoColunaGrade = @var.DescricaoColunaGrade;
                    variante.DescricaoLinhaMercadoLivreGrade = @var.DescricaoLinhaMercadoLivreGrade;
                    variante.DescricaoColunaMercadoLivreGrade = @var.DescricaoColunaMercadoLivreGrade;
                    variante.DescricaoLinhaMagentoGrade = @var.DescricaoLinhaMagentoGrade;
                    variante.DescricaoColunaMagentoGrade = @var.DescricaoColunaMagentoGrade;
                    variante.Linha = @var.Linha;
                    variante.Coluna = @var.Coluna;
                    variante.Ativo = produtoIntegrar.Ativo;
                    // Negative stock becomes 0 for one store type. In packaging mode the variant
                    // stock is divided by the package size without the Math.Floor used for the
                    // product total.
                    variante.QuantidadeEstoque = (Ecommerce.Tipo == TipoECommerce.MercadoLivre && @var.Estoque < 0) ? 0 : 
                                                 (controlaQuantidadeEmbalagens ? @var.Estoque / produtoIntegrar.QuantidadeProdutosEmbalagem.GetValueOrDefault(1) : @var.Estoque);
                    // Variants reuse the product price, already converted to per-package when
                    // packaging mode applies.
                    variante.Preco = produtoIntegrar.Preco;
                    variante.PrecoPromocao = produtoIntegrar.PrecoPromocao;
                    // A null or whitespace-only variant barcode falls back to the product barcode.
                    variante.CodigoBarra = @var.CodigoBarra == null ? produtoIntegrar.CodigoBarra : @var.CodigoBarra.Trim() != string.Empty ? @var.CodigoBarra : produtoIntegrar.CodigoBarra;
                    variante.Peso = produtoIntegrar.Peso;
                    // Dimensions are cast to int, so fractional values are dropped; 12.9 becomes
                    // 12.
                    variante.Largura = (int)produtoIntegrar.Largura;
                    variante.Altura = (int)produtoIntegrar.Altura;
                    variante.Comprimento = (int)produtoIntegrar.Comprimento;
                    variante.CodigoVarianteIntegracao = @var.CodigoVarianteIntegracao;
                    variante.CodProdutosEcommerceVariantes = @var.CodProdutosEcommerceVariantes;
                    variante.CodigoVariacaoIntegracao = @var.CodigoVariacaoIntegracao;
                    // For the two store types marked in Integrar, a variant follows the delete
                    // flag only when GradeAtualizacao is set; for other stores every variant
                    // follows excluir.
                    variante.Excluir = Ecommerce.Tipo == TipoECommerce.MercadoLivre || Ecommerce.Tipo == TipoECommerce.Magento_2_0 ? @var.GradeAtualizacao ? excluir : false : excluir;
                    variante.GradeAtualizacao = @var.GradeAtualizacao;
                    variante.ChaveConversaoEntidades = $"{@var.CodProdutos}-{@var.CodProdutosGradeTipo}";
                    return variante;
                }).ToList();
            }

            if (Ecommerce.Tipo == TipoECommerce.MercadoLivre)
            {
                // Left join of this product's catalog rows to the matching variant row by product
                // and grade. A catalog row with a grade takes that variant's stock, with the same
                // zero and package rules as above; a row without a grade takes the product total.
                produto.Catalogos = catalogosIntegrar.SelectMany(cat => variantesIntegrar.Where(x => x.CodProdutosGradeTipo == cat.CodProdutosGradeTipo && x.CodProdutos == cat.CodProdutos).DefaultIfEmpty()
                , (cat, @var) => new { cat, @var })
                .Where(a => a.cat.CodProdutos == produtoIntegrar.Cod)
                .Select(a => new ProdutoCatalogo()
                {
                    CodigoCatalogoIntegracao = a.cat.CodigoCatalogoIntegracao,
                    CodProdutosGradeTipo = a.cat.CodProdutosGradeTipo,
                    Preco = produto.Preco,
                    Estoque = a.cat.CodProdutosGradeTipo.GetValueOrDefault() > 0 ? ((Ecommerce.Tipo == TipoECommerce.MercadoLivre && a.@var.Estoque < 0) ? 0 :
                                                                                  (controlaQuantidadeEmbalagens ? a.@var.Estoque / produtoIntegrar.QuantidadeProdutosEmbalagem.GetValueOrDefault(1) : a.@var.Estoque))
                                                                                  : produto.QuantidadeEstoque
                }).ToList();
            }

            // Images are gathered when the store is set to receive them, or always for this store
            // type.
            if (Ecommerce.EnviarImagemProduto || Ecommerce.Tipo == TipoECommerce.MercadoLivre)
            {
                var produtoImagem = new ConsultaProdutosImagens(_db).CarregaDados(produtoIntegrar.Cod, produtoIntegrar.CodProdutosEcommerce).ToList();

                var NomeArquivo = string.Empty;
                var caminhoImagem = string.Empty;

                foreach (var prodImg in produtoImagem)
                {
                    #region Verifica se a imagem esta integrada para algum e-commerce selecionado
                    // Store codes the image is already linked to. For a deletion of the image or
                    // the product, the store of the image's product record is added. This lets a
                    // removal be sent even without an image link row.
                    var consultaIntegradoComEcommerce = _db.TAB_ProdutosImagensECommerce
                        .Where(x => x.CodProdutosImagens == prodImg.CodProdutosImagens)
                        .Select(prodIEc => prodIEc.CodECommerce);

                    if (prodImg.Excluir || produto.Excluir)
                        consultaIntegradoComEcommerce = consultaIntegradoComEcommerce.Union(_db.TAB_ProdutosECommerce
                        .Where(prodEc => prodEc.Cod == prodImg.CodProdutosEcommerce)
                        .Select(prodEc => prodEc.CodECommerce));

                    // Only images tied to this store are added to the product; others are skipped
                    // silently.
                    if (consultaIntegradoComEcommerce.Any(x => x == Ecommerce.Cod))
                    #endregion
                    {
                        // A fresh entity and cleared paths for each image, so values from the
                        // previous image do not leak into this one.
                        imagem = new ProdutoImagem();
                        NomeArquivo = string.Empty;
                        caminhoImagem = string.Empty;
                        var enderecoSistema = eCommerceConfiguracao.EnderecoExternoSistema;

                        // A trailing slash is added so the relative "../Imagens" paths built below
                        // join onto the address correctly.
                        if (!string.IsNullOrWhiteSpace(enderecoSistema) && enderecoSistema.LastOrDefault() != '/')
                        {
                            enderecoSistema += "/";
                        }
                        imagem.Cod = prodImg.CodProdutosEcommerceImagens;
                        imagem.CodigoEcommerceIntegracao = prodImg.CodigoEcommerceIntegracao;
                        imagem.CodProdutosEcommerce = Ecommerce.Cod;
                        imagem.URLImagem = prodImg.URLImagem;
                        imagem.Posicao = prodImg.Posicao;
                        imagem.CodProdutosImagens = prodImg.CodProdutosImagens;
                        imagem.NomeDoArquivo = prodImg.NomeArquivo;

                        if (!prodImg.Excluir)
                        {
                            // These URL-based store types fetch images by public address, so the
                            // external system address is required. Its absence aborts the whole
                            // product build with a warning.
                            if ((eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.WebPorta ||
                                 eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.DallazoShop ||
                                 eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.VHSys ||
                                 eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.MercadoLivre ||
                                 eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.DallazoShopHstoreB2BWebPorta ||
                                 eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.WebEnvios
                                 ) && string.IsNullOrEmpty(enderecoSistema))
                                throw new RegraDeNegocioException("Endereço Externo do Sistema não informado no configurador geral para integrar as imagens do produto").asWarning();

                            // Name and extension come from the first and last dot-separated parts.
                            // For "foto.final.jpg" this gives "foto" and "jpg", and the file
                            // looked for is "foto_original.jpg".
                            var nomeSemExtensao = prodImg.NomeArquivo.Split('.').First();
                            var extensao = prodImg.NomeArquivo.Split('.').Last();

                            // MapPath needs an ASP.NET request context, since HttpContext.Current
                            // is null outside a request. The folder sits one level above the
                            // application root, under the product code.
                            NomeArquivo = HttpContext.Current.Server.MapPath($@"~/../Imagens/Produtos/{produtoIntegrar.Cod.ToString()}/{nomeSemExtensao}_original.{extensao}");

                            if (System.IO.File.Exists(NomeArquivo))
                            {
                                if (eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.WebPorta ||
                                    eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.DallazoShop ||
                                    eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.VHSys ||
                                    eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.WebEnvios)
                                    caminhoImagem = $@"{enderecoSistema}../Imagens/Produtos/{produtoIntegrar.Cod.ToString()}/{nomeSemExtensao}_original.{extensao}";
                                else
                                {
                                    if (eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.MercadoLivre ||
                                        eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.DallazoShopHstoreB2BWebPorta)
                                    {

                                        if (enderecoSistema.LastIndexOf("/") == enderecoSistema.Length - 1)
                                            enderecoSistema = enderecoSistema.Remove(enderecoSistema.LastIndexOf("/"));

                                        caminhoImagem = $@"{new Uri(new Uri(enderecoSistema), ".").AbsoluteUri}Imagens/Produtos/{produtoIntegrar.Cod.ToString()}/{nomeSemExtensao}_original.{extensao}";
                                    }
                                    else
                                        imagem.Mime = System.Web.MimeMapping.GetMimeMapping(NomeArquivo);
                                }
                            }
                            else
                            {
                                // When no "_original" copy exists, the file is looked up under its
                                // stored name in the same folder.
                                NomeArquivo = System.Web.HttpContext.Current.Server.MapPath($"~/../Imagens/Produtos/{produtoIntegrar.Cod.ToString()}/{prodImg.NomeArquivo}");

                                if (System.IO.File.Exists(NomeArquivo))
                                {
                                    if (eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.WebPorta ||
                                    eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.DallazoShop ||
                                    eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.VHSys ||
                                    eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.DallazoShopHstoreB2BWebPorta ||
                                    eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.WebEnvios)
                                        caminhoImagem = $@"{enderecoSistema}../Imagens/Produtos/{produtoIntegrar.Cod.ToString()}/{prodImg.NomeArquivo}";
                                    else
                                    {
                                        if (eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.MercadoLivre)
                                        {
                                            // Here the trailing slash added above is kept, so
                                            // resolving "." returns the address itself, and the
                                            // image path is appended to it.
                                            caminhoImagem = $@"{new Uri(new Uri(enderecoSistema), ".").AbsoluteUri}Imagens/Produtos/{produtoIntegrar.Cod.ToString()}/{prodImg.NomeArquivo}";
                                        }
                                        else
                                            imagem.Mime = System.Web.MimeMapping.GetMimeMapping(NomeArquivo);
                                    }
                                }
                                else
                                    break;
                            }
                            // URL-based types get the public address; the others get the local
                            // file path, which is read below when content is sent.
                            imagem.CaminhoImagem = eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.WebPorta ||
                                                   eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.DallazoShop ||
                                                   eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.VHSys ||
                                                   eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.MercadoLivre ||
                                                   eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.DallazoShopHstoreB2BWebPorta ||
                                                   eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.WebEnvios
                ? caminhoImagem : NomeArquivo;
                            // An image the store already knows (positive remote code) or one sent
                            // by URL goes with empty Base64. Otherwise the file is read from
                            // CaminhoImagem, and a missing file again ends the image loop.
                            if (prodImg.CodigoEcommerceIntegracao > 0 || (eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.WebPorta ||
                                                                          eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.DallazoShop ||
                                                                          eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.VHSys ||
                                                                          eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.MercadoLivre ||
                                                                          eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.DallazoShopHstoreB2BWebPorta ||
                                                                          eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.WebEnvios))
                                imagem.Base64 = string.Empty;
                            else
                            {
                                if (System.IO.File.Exists(imagem.CaminhoImagem))
                                {
                                    imagem.Base64 = Convert.ToBase64String(System.IO.File.ReadAllBytes(imagem.CaminhoImagem));
                                }
                                else
                                    break;
                            }
                        }

                        // Images marked for deletion skip all path work above and carry only their
                        // ids and the flag.
                        imagem.Excluir = prodImg.Excluir;

                        produto.Imagens.Add(imagem);
                    }
                }
            }
            return produto;
        }

        /// <summary>
        /// Records the store's answer for one product and returns the error text gathered, which is
        /// empty on full success. It updates stored tokens, then either removes links when the
        /// store reports the product missing, or saves the product, variant and image links. It
        /// finishes by stamping the integration date or the error. It sets
        /// ProdutosECommerceIntegrado, which the variant and image saves and the final stamping
        /// depend on.
        /// </summary>
        private string GravaRetornosProdutoIntegrado(ECommerceProduto produto)
        {
            // One timestamp is taken at the start and used for DataIntegracao at the end.
            var date = DateTime.Now;
            bool excecaoLancada = false;
            string errosIntegracao = string.Empty;
            string quebra = Environment.NewLine;
            bool excluido = false;

            //Salva os tokens atualizados
            var tab = _db.TAB_ECommerce.Find(eCommerceConfiguracao.Cod);
            // Copies the token values held by the configuration onto the store row. The
            // SaveChanges at the end persists them on every branch, including removal.
            tab.RefreshTokenMercadoLivre = eCommerceConfiguracao.RefreshTokenMercadoLivre;
            tab.AccessTokenMercadoLivre = eCommerceConfiguracao.AccessTokenMercadoLivre;
            _db.Entry(tab).State = EntityState.Modified;

            // A product MensagemErro of "EXCLUIR", in any letter case, means the store did not
            // find the product, and its local links are removed instead of saved.
            if (!string.IsNullOrEmpty(produto.MensagemErro) && produto.MensagemErro.ToUpper() == "EXCLUIR")
            {
                // For this store type, when not deleting and a local record exists, each distinct
                // grade linked to the record is unlinked. The explanation is then saved on the
                // record right away. RetornaGradesProdutosEcommerce turns null grades into 0, so
                // the product-level row is included.
                if (Ecommerce.Tipo == TipoECommerce.NuvemShop && !produto.Excluir && produto.CodProdutosEcommerce > 0)
                {
                    var codGrade = RetornaGradesProdutosEcommerce(produto.CodProdutosEcommerce);
                    foreach (int codGradeTipo in codGrade)
                    {
                        new DesassociarProdutos(_db).Desassociar(produto.Cod, codGradeTipo, Ecommerce.Cod, 0, null, true);
                    }
                    errosIntegracao = $"Não encontrado no E-Commerce nenhum produto-pai que corresponda ao código de integração [{produto.CodigoProdutoIntegracao}] do produto do ERP [{produto.Cod}]. A integração desse produto{(codGrade.Any() ? " e suas variantes " : " ")}foi excluída do ERP. Realize novamente a integração ou associação do produto.";
                    GravarMensagemErroProdutosEcommerce(produto.CodProdutosEcommerce, errosIntegracao, true);
                }
                else
                {
                    // Otherwise each variant is unlinked by the grade parsed from its
                    // "product-grade" key, and then the product itself. excluido skips the date
                    // and error stamping at the end, since the record is gone.
                    foreach (Integracoes.ECommerces.Entidades.ProdutoVariante variante in produto.Variantes)
                    {
                        new DesassociarProdutos(_db).Desassociar(produto.Cod, variante.Cod.Split('-')[1].Int(), Ecommerce.Cod, 0, null, true);
                    }
                    new DesassociarProdutos(_db).Desassociar(produto.Cod, 0, Ecommerce.Cod, 0, null, false, true, true, true);
                    excluido = true;
                }
            }
            else
            {
                var produtoGravar = new MV_ProdutosECommerce();

                // Editar is false when the product has no record in this store yet, so
                // GravarProdutos creates one.
                produtoGravar.Editar = true;
                if (produto.CodProdutosEcommerce == 0) produtoGravar.Editar = false;

                produtoGravar.CodProdutos = produto.Cod;
                produtoGravar.CodigoCategoriasIntegracao = produto.CodigoCategoriasIntegracao;
                produtoGravar.TipoAnuncioIntegracao = produto.TipoAnuncioIntegracao;
                produtoGravar.JsonAtributosCategoria = produto.JsonAtributosCategoria;
                produtoGravar.StatusAnuncioIntegracao = produto.StatusAnuncioIntegracao;
                produtoGravar.PalavrasChaves = produto.PalavrasChaves;
                produtoGravar.Texto = produto.Texto;
                produtoGravar.UrlVideo = produto.UrlVideoProdutosECommerce;

                if (produtoGravar.Editar)
                {
                    // On edit, the record's key and current description are reloaded from the
                    // database by store and product code.
                    var codigo = _db.TAB_ProdutosECommerce.Where(prodEcom => prodEcom.CodECommerce == Ecommerce.Cod && prodEcom.CodProdutos == produtoGravar.CodProdutos).Select(prodEcom => new { prodEcom.Cod, prodEcom.Descricao }).FirstOrDefault();
                    produtoGravar.Cod = codigo.Cod;
                    produtoGravar.Descricao = codigo.Descricao;
                }
                else
                {
                    produtoGravar.Descricao = string.Empty;
                }
                produtoGravar.CodECommerce = Ecommerce.Cod;
                produtoGravar.CodigoProdutoIntegracao = produto.CodigoProdutoIntegracao;
                produtoGravar.Excluir = false;
                produtoGravar.CodigoCategoriasIntegracaoAdicionais = produto.CodigoCategoriasIntegracaoAdicionais;
                produtoGravar.Modelo = produto.Modelo;
                produtoGravar.ItensInclusos = produto.ItensInclusos;

                produtoGravar.TipoGarantia = (Util.TipoGarantiaMercadoLivre?)produto.TipoGarantia;
                if (!string.IsNullOrWhiteSpace(produto.TipoGarantiaPeriodo))
                    produtoGravar.TipoGarantiaPeriodo = produto.TipoGarantiaPeriodo.RetornaEnum<Util.TipoGarantiaMercadoLivrePeriodo>();
                produtoGravar.TempoGarantia = produto.TempoGarantia;
                produtoGravar.integrarApenasCatalogos = produto.IntegrarApenasCatalogos;

                // Adds a line break only when text already exists. The store's product error is
                // then appended with the product code.
                errosIntegracao += string.IsNullOrEmpty(errosIntegracao) ? string.Empty : quebra;
                errosIntegracao += string.IsNullOrEmpty(produto.MensagemErro) ? string.Empty :
                                    $@"Ocorreu um erro na integração do produto com o e-commerce. Produto [{produto.Cod.ToString()}]. Motivo: {produto.MensagemErro}";

                if (eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.MercadoLivre)
                    errosIntegracao += produto.MensagemErrosCatalogosMercadoLivre;

                if (!string.IsNullOrWhiteSpace(produto.MensagemErroAnuncios))
                    errosIntegracao += $"Erro ao integrar anuncio: {produto.MensagemErroAnuncios}";

                try
                {
                    // For this store type, a product with exactly one variant and no grade stores
                    // that variant's remote code on the product record.
                    if (Ecommerce.Tipo == TipoECommerce.TrayCommerce && produto.Variantes?.Count == 1 && produto.Variantes[0].CodProdutosGradeTipo == 0)
                        produtoGravar.CodigoVarianteIntegracao = produto.Variantes.FirstOrDefault().CodigoVarianteIntegracao;

                    // excecaoLancada is true after a successful save and false after a failed one.
                    // The variant loop below overwrites it, so the image step runs only when the
                    // last save attempted succeeded.
                    ProdutosECommerceIntegrado = new GravarProdutos(_db).Gravar(produtoGravar, false);
                    excecaoLancada = true;
                }
                catch (RegraDeNegocioException ex)
                {
                    excecaoLancada = false;
                    // On failure no record is linked, so the variant and image rows saved below
                    // get a null product link, and the final stamping is skipped.
                    ProdutosECommerceIntegrado = null;
                    errosIntegracao += $"{(string.IsNullOrEmpty(errosIntegracao) ? "" : quebra)}Ocorreu um erro na integração do produto com o e-commerce. Produto [{produto.Cod.ToString()}] não vinculado com sua loja {LojaIntegrar}. Motivo: " + ex.Message;
                }

                // The descending order of the remote code handles variants that already have a
                // code before those without one, since null and empty codes sort last.
                foreach (var variante in produto.Variantes.OrderByDescending(x => x.CodigoVarianteIntegracao).ToList())
                {
                    if (string.IsNullOrEmpty(variante.MensagemErro))
                    {
                        var prodVariante = new MV_ProdutosECommerceVariantes();
                        prodVariante.Cod = variante.CodProdutosEcommerceVariantes;
                        prodVariante.Editar = true;
                        // Editar is false for a variant with no existing link row, so a new row is
                        // created.
                        if (variante.CodProdutosEcommerceVariantes == 0) prodVariante.Editar = false;

                        prodVariante.CodigoVarianteIntegracao = variante.CodigoVarianteIntegracao;
                        prodVariante.TAB_ProdutosECommerce = ProdutosECommerceIntegrado;

                        // The grade comes from the key; "15-7" gives 7. Grade 0 leaves
                        // CodProdutosGradeTipo unset, for the product-level variant.
                        if (variante.Cod.Split('-').Count() > 1)
                        {
                            if (variante.Cod.Split('-')[1].Int() > 0)
                            {
                                prodVariante.CodProdutosGradeTipo = variante.Cod.Split('-')[1].Int();
                            }
                        }

                        prodVariante.DataIntegracao = DateTime.Now;

                        try
                        {
                            new GravarVariantes(_db).Gravar(prodVariante, false);
                            excecaoLancada = true;
                        }
                        catch (RegraDeNegocioException ex)
                        {
                            excecaoLancada = false;
                            errosIntegracao += $"{(!string.IsNullOrEmpty(errosIntegracao) ? quebra : "")}Ocorreu um erro na integração da variante do produto com o e-commerce. Produto [{variante.Cod.Split('-')[0]}] {(variante.Cod.Split('-').Count() > 0 ? $"Grade: [{variante.Cod.Split('-')[1]}] " : "")}não vinculado com sua loja {LojaIntegrar}. Motivo: " + ex.Message;
                        }
                    }
                    else if (variante.MensagemErro.ToUpper() == "EXCLUIR")
                    {
                        //Exclui associação
                        new DesassociarProdutos(_db).Desassociar(produto.Cod, variante.Cod.Split('-')[1].Int(), Ecommerce.Cod, 0, null, true);
                    }
                    else
                    {
                        errosIntegracao += $"{(!string.IsNullOrEmpty(errosIntegracao) ? quebra : "")}Ocorreu um erro na integração da variante do produto com o e-commerce. Produto [{variante.Cod.Split('-')[0]}] {(variante.Cod.Split('-').Count() > 0 ? $"Grade: [{variante.Cod.Split('-')[1]}] " : "")}. Motivo: {variante.MensagemErro}";
                    }
                }
                
                // Images are recorded only when the last product or variant save succeeded;
                // otherwise their results are ignored.
                if (excecaoLancada)
                {
                    foreach (var imagem in produto.Imagens)
                    {
                        // "REINTEGRARIMAGEM" removes the image link, clears its ids and message,
                        // and sends it again through a new client. Every type except the one
                        // tested re-reads the file as Base64. The checks below then see the image
                        // as the reintegration call leaves it.
                        if ((string.IsNullOrEmpty(imagem.MensagemErro) ? "" : imagem.MensagemErro.ToUpper()) == "REINTEGRARIMAGEM")
                        {
                            //Exclui associação para reintegrar a imagem
                            new DesassociarProdutos(_db).Desassociar(produto.Cod, 0, Ecommerce.Cod, imagem.Cod, null, false, true);
                            IECommerce eCommerceReintegrar = new Integracoes.ECommerces.ECommerces(eCommerceConfiguracao);

                            imagem.Cod = 0;
                            imagem.CodigoEcommerceIntegracao = 0;
                            imagem.MensagemErro = string.Empty;

                            if (!(eCommerceConfiguracao.Tipo == TipoECommerceIntegracao.WebPorta))
                                imagem.Base64 = Convert.ToBase64String(System.IO.File.ReadAllBytes(imagem.CaminhoImagem));

                            eCommerceReintegrar.IntegrarImagemProduto(imagem, produto.CodigoProdutoIntegracao);
                        }

                        // "EXCLUIR" removes the image link. An image with no error and a positive
                        // remote code is saved, with Editar false when it has no local link yet.
                        // Any other message is added to the error text.
                        if ((string.IsNullOrEmpty(imagem.MensagemErro) ? "" : imagem.MensagemErro.ToUpper()) == "EXCLUIR")
                            new DesassociarProdutos(_db).Desassociar(produto.Cod, 0, Ecommerce.Cod, imagem.Cod, null, false, true);

                        else if (string.IsNullOrEmpty(imagem.MensagemErro) && imagem.CodigoEcommerceIntegracao > 0)
                        {
                            var produtoImagemGravar = new MV_ProdutosECommerceImagens();

                            produtoImagemGravar.Cod = imagem.Cod;
                            produtoImagemGravar.Editar = true;
                            if (imagem.Cod == 0) produtoImagemGravar.Editar = false;

                            produtoImagemGravar.CodProdutos = produto.Cod;
                            produtoImagemGravar.CodProdutosImagens = imagem.CodProdutosImagens;
                            produtoImagemGravar.TAB_ProdutosECommerce = ProdutosECommerceIntegrado;
                            produtoImagemGravar.CodigoEcommerceIntegracao = imagem.CodigoEcommerceIntegracao;
                            produtoImagemGravar.NomeArquivo = imagem.NomeDoArquivo;
                            produtoImagemGravar.URLImagem = imagem.URLImagem;
                            produtoImagemGravar.Excluir = false;

                            // Image rows are saved only when the store receives images or is of
                            // this type. A save error is added to the text instead of stopping the
                            // loop.
                            if (Ecommerce.EnviarImagemProduto || Ecommerce.Tipo == TipoECommerce.MercadoLivre)
                            {
                                try
                                {
                                    new GravarImagens(_db).Gravar(produtoImagemGravar, false);
                                }
                                catch (RegraDeNegocioException ex)
                                {
                                    errosIntegracao += $"{(!string.IsNullOrEmpty(errosIntegracao) ? quebra : "")}Ocorreu um erro na integração da imagem do produto com o e-commerce. Produto [{produto.Cod.ToString()}]. Motivo: " + ex.Message;
                                }
                            }
                        }
                        else if (!string.IsNullOrEmpty(imagem.MensagemErro))
                        {
                            errosIntegracao += $"{(!string.IsNullOrEmpty(errosIntegracao) ? quebra : "")}Ocorreu um erro na integração da imagem do produto com o e-commerce. Produto [{produto.Cod.ToString()}]. Motivo: {imagem.MensagemErro}";
                        }
                    }
                }

            }

            // The first SaveChanges commits everything tracked so far, such as tokens, removals
            // and saved rows. On success, the product record is then stamped with the date;
            // otherwise it receives the first 1000 characters of the error text, in a second save.
            try
            {
                _db.SaveChanges();

                if (!excluido && ProdutosECommerceIntegrado != null)
                {
                    if (string.IsNullOrEmpty(errosIntegracao))
                    {
                        ProdutosECommerceIntegrado.DataIntegracao = date;
                    }
                    else
                    {
                        ProdutosECommerceIntegrado.ErroIntegracao = TextoHelper.Substring(errosIntegracao, 0, 1000);
                    }
                    _db.Entry(ProdutosECommerceIntegrado).State = EntityState.Modified;
                    _db.SaveChanges();
                }
            }
            catch (RegraDeNegocioException ex)
            {
                // Only RegraDeNegocioException is caught here, and it is rethrown with the same
                // message and inner exception. Other exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }

            return errosIntegracao;
        }

        /// <summary>
        /// Returns an empty string when the grade setup fits the store, or the reason text when it
        /// does not. EnviarGradeProduto is read fresh from the database, with null counting as
        /// false.
        /// </summary>
        private string ValidarEnviarGrade(ECommerceProduto produto, OrigemIntegracao origem)
        {
            bool isSituacaoValidaIntegracao = ConversorHelper.Bool(_db.TAB_ECommerce.Find(Ecommerce.Cod)?.EnviarGradeProduto);
            if (isSituacaoValidaIntegracao)
            {
                // With grades enabled, a product whose ControlarGrade is set fails when it has no
                // variants or any variant without a grade. With grades disabled, any variant with
                // a grade fails.
                if ((produto.Variantes.Count == 0 || produto.Variantes.Any(x => x.CodProdutosGradeTipo == 0)) && ConversorHelper.Bool(_db.TAB_Produtos.Find(produto.Cod).ControlarGrade))
                    return "Ecommerce configurado para enviar grade. Produto controla grade mas não está enviando nenhuma grade.";
            }
            else
            {
                if (produto.Variantes.Any(x => x.CodProdutosGradeTipo > 0))
                    return "Ecommerce não está configurado para operações com grade.";
            }
            return "";
        }

        /// <summary>
        /// Writes an error text to a product record. It returns quietly when the key is not found.
        /// Only ErroIntegracao is marked modified. Saving happens here only when persistirEntidade
        /// is true; otherwise the next SaveChanges commits it. Any exception is rethrown as
        /// RegraDeNegocioException with the same message and inner exception.
        /// </summary>
        private void GravarMensagemErroProdutosEcommerce(int codProdutosEcommerce, string mensagemErro, bool persistirEntidade = false)
        {
            try
            {
                TAB_ProdutosECommerce prodEcom = _db.TAB_ProdutosECommerce.Find(codProdutosEcommerce);
                if (prodEcom == null)
                    return;

                prodEcom.ErroIntegracao = mensagemErro;
                _db.Entry(prodEcom).Property(x => x.ErroIntegracao).IsModified = true;
                if (persistirEntidade)
                    _db.SaveChanges();

            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// Distinct grade codes of one product record's variant rows, with null read as 0. The
        /// query is untracked, so nothing loaded here joins the pending changes.
        /// </summary>
        private int[] RetornaGradesProdutosEcommerce(int codProdutosEcommerce)
        {
            int[] codGradeTipo =
                _db.TAB_ProdutosECommerceVariantes.AsNoTracking()
                .Where(v => v.CodProdutosECommerce == codProdutosEcommerce)
                .Select(v => v.CodProdutosGradeTipo ?? 0)
                .Distinct()
                .ToArray();
            return codGradeTipo;
        }
    }
}
