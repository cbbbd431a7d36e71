/*
 * Links an ERP product to an e-commerce channel record, with an optional variant, and edits
 * channel records that already exist. Associar looks up the TAB_ProdutosECommerce row for the
 * product and channel pair. It then chooses between filling in an existing row, editing it or
 * creating a new one, and for Mercado Livre it pulls listing data from the API. Gravar either
 * updates only the integration code of a stored entity or delegates to GravarProdutos and then
 * GravarVariantes, all on one shared context. Editar rebuilds a full model from the stored row
 * plus the edited fields and saves it through Gravar.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Produto;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Produto.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoVariante;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoVariante.Entidades;
using Jalritor.Integracoes.ECommerces;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos
{
    public class AssociarProdutos
    {
        /// <summary>
        /// Context shared with every helper created here (ConfiguracaoEcommerce, GravarProdutos,
        /// GravarVariantes, PesquisarProdutos, PesquisarECommerce), so a single SaveChanges in
        /// Gravar commits all of their pending changes together.
        /// </summary>
        private DataBaseEntities db;
        /// <summary>
        /// A caller can pass its own context so this work joins its unit of work; with null, a
        /// private context is created.
        /// </summary>
        public AssociarProdutos(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public void Associar(MV_ProdutosAssociar mvProdutosAssociar)
        {
            // Stays 0 when no row exists for the pair, because FirstOrDefault over an int
            // projection returns 0; the checks below rely on that.
            int codigoProdutoEcommerce = 0;
            string descricaoOriginal = "";
            MV_ProdutosECommerce produtoGravar = new MV_ProdutosECommerce();
            MV_ProdutosECommerceVariantes produtoVarianteGravar = null;
            bool associaProdutoExistente = false;
            try
            {
                //CONSULTA PROD ECOMMERCE
                codigoProdutoEcommerce = (from prodEcom in db.TAB_ProdutosECommerce
                                          where prodEcom.CodProdutos == mvProdutosAssociar.CodProdutos
                                          && prodEcom.CodECommerce == mvProdutosAssociar.CodECommerces
                                          select prodEcom.Cod).FirstOrDefault();

                // Same filter as the previous query, run separately to fetch the integration code;
                // it is null when no row matches.
                string codigoProdutoEcommerceIntegracao = (from prodEcom in db.TAB_ProdutosECommerce
                                                           where prodEcom.CodProdutos == mvProdutosAssociar.CodProdutos
                                                           && prodEcom.CodECommerce == mvProdutosAssociar.CodECommerces
                                                           select prodEcom.CodigoProdutoIntegracao).FirstOrDefault();

                // Three cases. A row that exists with an empty integration code only gets that
                // code filled in; a null code does not equal string.Empty and falls to the next
                // branches. A row that exists and either has a grade type or is not Mercado Livre
                // is edited under its Cod. Anything else is saved with Editar false and no Cod.
                // Example: Mercado Livre, CodProdutosGradeTipo 0, stored code "X" takes the last
                // branch.
                if (codigoProdutoEcommerce > 0 && codigoProdutoEcommerceIntegracao == string.Empty)
                {
                    associaProdutoExistente = true;
                    produtoGravar.Cod = codigoProdutoEcommerce;
                }
                else if (codigoProdutoEcommerce > 0 && (mvProdutosAssociar.CodProdutosGradeTipo != 0 || !mvProdutosAssociar.TipoECommerce.Equals(TipoECommerce.MercadoLivre)))
                {
                    produtoGravar.Editar = true;
                    produtoGravar.Cod = codigoProdutoEcommerce;
                }
                else
                {
                    produtoGravar.Editar = false;
                }

                //CONSULTA DESCRIÇÃO ORIGINAL
                descricaoOriginal = (from prod in db.TAB_Produtos
                                     where prod.Cod == mvProdutosAssociar.CodProdutos
                                     select prod.Descricao).FirstOrDefault();

                // The description is stored only when it differs from the ERP product's; otherwise
                // it is saved empty. Example: ERP "Camisa" and channel "Camisa" give string.Empty.
                produtoGravar.Descricao = descricaoOriginal != mvProdutosAssociar.DescricaoProdutoECommerce ? mvProdutosAssociar.DescricaoProdutoECommerce : string.Empty;
                produtoGravar.CodProdutos = mvProdutosAssociar.CodProdutos;
                produtoGravar.CodECommerce = mvProdutosAssociar.CodECommerces;
                produtoGravar.Excluir = false;

                // Categories come straight from the request in every case, unlike Editar, which
                // may keep the stored ones.
                produtoGravar.CodigoCategoriasIntegracao = mvProdutosAssociar.CodigoCategoriasIntegracao;

                //BUSCA Attributes, Status, Tipo da API
                if (mvProdutosAssociar.TipoECommerce == TipoECommerce.MercadoLivre)
                {
                    // Mercado Livre only: builds a client from the channel's configuration and
                    // fetches the listing by its integration code. Status, listing type and
                    // attribute JSON are copied from the first returned item. If the list is null
                    // or empty, those fields stay unset.
                    var ecommerces = new ECommerces(new ConfiguracaoEcommerce(mvProdutosAssociar.CodECommerces, db).RetornaConfiguracao());
                    var produtoRetorno = ecommerces.RetornaProduto(mvProdutosAssociar.CodigoProdutoIntegracao);

                    if (produtoRetorno.ListaProdutosIntegrados?.Count > 0)
                    {
                        var produto = produtoRetorno.ListaProdutosIntegrados.FirstOrDefault();
                        produtoGravar.StatusAnuncioIntegracao = produto.StatusAnuncioIntegracao;
                        produtoGravar.TipoAnuncioIntegracao = produto.TipoAnuncioIntegracao;
                        produtoGravar.JsonAtributosCategoria = produto.JsonAtributosCategoria;
                    }
                }

                // Chooses whether the product row receives the integration code. It is set when
                // both codes are present, or for any product without a grade type. A graded
                // product (CodProdutosGradeTipo > 0) with no variant code leaves it null.
                if (!string.IsNullOrWhiteSpace(mvProdutosAssociar.CodigoVarianteIntegracao) && !string.IsNullOrWhiteSpace(mvProdutosAssociar.CodigoProdutoIntegracao))
                {
                    produtoGravar.CodigoProdutoIntegracao = mvProdutosAssociar.CodigoProdutoIntegracao;
                }
                else if (mvProdutosAssociar.CodProdutosGradeTipo > 0)
                {
                    if (!string.IsNullOrWhiteSpace(mvProdutosAssociar.CodigoVarianteIntegracao))
                        produtoGravar.CodigoProdutoIntegracao = mvProdutosAssociar.CodigoProdutoIntegracao;
                }
                else
                {
                    produtoGravar.CodigoProdutoIntegracao = mvProdutosAssociar.CodigoProdutoIntegracao;
                }

                //TRATAR PRODUTOVARIANTE SE HOUVER 
                if (!string.IsNullOrWhiteSpace(mvProdutosAssociar.CodigoVarianteIntegracao))
                {
                    // A variant model is built only when a variant code was sent. It is linked by
                    // CodProdutosECommerce only when an existing row was found; new rows get
                    // linked through TAB_ProdutosECommerce inside Gravar.
                    produtoVarianteGravar = new MV_ProdutosECommerceVariantes();
                    produtoVarianteGravar.Editar = false;
                    if (codigoProdutoEcommerce != 0)
                        produtoVarianteGravar.CodProdutosECommerce = codigoProdutoEcommerce;
                    if (!string.IsNullOrWhiteSpace(mvProdutosAssociar.CodigoVarianteIntegracao))
                    {
                        produtoVarianteGravar.CodigoVarianteIntegracao = mvProdutosAssociar.CodigoVarianteIntegracao;
                    }
                    else
                    {
                        produtoVarianteGravar.CodigoVarianteIntegracao = mvProdutosAssociar.CodigoProdutoIntegracao;
                    }
                    // Grade type is copied as sent, including 0.
                    produtoVarianteGravar.CodProdutosGradeTipo = mvProdutosAssociar.CodProdutosGradeTipo;
                }

                //GRAVAR PROD ECOMMERCE
                Gravar(produtoGravar, produtoVarianteGravar, true, associaProdutoExistente);
            }
            catch (RegraDeNegocioException ex)
            {
                // Only RegraDeNegocioException is rethrown here, keeping the original message and
                // inner exception; other exception types propagate unchanged.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// Grava os dados novamente do produto e variante informado
        /// </summary>
        /// <param name="produtoGravar">Produto para alteração</param>
        /// <param name="produtoVarianteGravar">Variante para alteração ( opcional )</param>
        /// <param name="persistirEntidade">Se passa como true ele já persiste</param>
        public void Gravar(MV_ProdutosECommerce produtoGravar, MV_ProdutosECommerceVariantes produtoVarianteGravar = null, bool persistirEntidade = false, bool associaProdutoExistente = false)
        {
            try
            {
                // Existing-row path: the entity is loaded by Cod and only CodigoProdutoIntegracao
                // is overwritten. All other fields of produtoGravar are ignored here.
                if (associaProdutoExistente)
                {
                    var entidade = db.TAB_ProdutosECommerce.Find(produtoGravar.Cod);
                    entidade.CodigoProdutoIntegracao = produtoGravar.CodigoProdutoIntegracao;
                    db.Entry(entidade).State = System.Data.Entity.EntityState.Modified;
                    if (produtoVarianteGravar != null)
                    {
                        produtoVarianteGravar.TAB_ProdutosECommerce = entidade;
                        var ret = new GravarVariantes(db).Gravar(produtoVarianteGravar);
                    }
                }
                else
                {
                    // The variant code is copied onto the product model before GravarProdutos
                    // runs, so the product record also carries it.
                    if (produtoVarianteGravar != null)
                        produtoGravar.CodigoVarianteIntegracao = produtoVarianteGravar.CodigoVarianteIntegracao;

                    //GRAVA O PRODUTO
                    var retorno = new GravarProdutos(db).Gravar(produtoGravar);

                    //GRAVA VARIANTES SE TIVER
                    if (produtoVarianteGravar != null)
                    {
                        // The variant references the entity returned by GravarProdutos rather than
                        // a key, so the link holds even when that entity is new and has no Cod
                        // until SaveChanges.
                        produtoVarianteGravar.TAB_ProdutosECommerce = retorno;
                        var ret = new GravarVariantes(db).Gravar(produtoVarianteGravar);
                    }
                }
                // With false, changes stay pending on the shared context for the caller to save;
                // Associar and Editar both pass true.
                if (persistirEntidade)
                    db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// Loads the stored channel product and the target channel, merges them with the edited
        /// fields, and saves with Editar true and no variant.
        /// </summary>
        public void Editar(MV_ProdutosECommerceEditar produtoEditar)
        {
            try
            {

                TAB_ProdutosECommerce produtoBanco = new PesquisarProdutos(db).Pesquisar(produtoEditar.Cod);

                var ecommerce = new PesquisarECommerce(db).Pesquisar(produtoEditar.CodECommerce);

                // True only when the stored channel is MagaZord or Mercado Livre and the target
                // channel has that same type. In that case the stored integration categories are
                // kept and the edited ones are ignored. Example: stored MagaZord with target
                // MagaZord keeps the stored categories; stored MagaZord with a target of another
                // type uses the edited ones.
                bool mesmaIntegracao = (produtoBanco.TAB_ECommerce.Tipo == TipoECommerce.MagaZord || produtoBanco.TAB_ECommerce.Tipo == TipoECommerce.MercadoLivre) && produtoBanco.TAB_ECommerce.Tipo == ecommerce.Tipo;


                // Identity and integration state (Cod, CodProdutos, DataIntegracao, integration
                // code, error, listing status and type, attribute JSON) come from the stored row.
                // Editable content comes from produtoEditar.
                MV_ProdutosECommerce produtoGravar = new MV_ProdutosECommerce()
                {
                    Cod = produtoBanco.Cod,
                    CodProdutos = produtoBanco.CodProdutos,
                    Descricao = produtoEditar.Descricao,
                    DataIntegracao = produtoBanco.DataIntegracao,
                    CodECommerce = produtoEditar.CodECommerce,
                    CodECommerceCategorias = produtoEditar.CodECommerceCategorias,
                    CodCategoriaEcommerce = produtoEditar.CodCategoriaEcommerce,
                    CodDestaque = produtoEditar.CodDestaque,
                    CodECommerceDestaquesPortal = produtoEditar.CodECommerceDestaquesPortal,
                    CodigoProdutoIntegracao = produtoBanco.CodigoProdutoIntegracao,
                    ErroIntegracao = produtoBanco.ErroIntegracao,
                    UrlVideo = produtoEditar.UrlVideo,
                    PalavrasChaves = produtoEditar.PalavrasChaves,
                    Texto = produtoEditar.Texto,
                    StatusAnuncioIntegracao = produtoBanco.StatusAnuncioIntegracao,
                    TipoAnuncioIntegracao = produtoBanco.TipoAnuncioIntegracao,
                    JsonAtributosCategoria = produtoBanco.JsonAtributosCategoria,
                    Excluir = false,
                    Editar = true,
                    //CATEGORIAS
                    CodigoCategoriasIntegracao = mesmaIntegracao ? produtoBanco.CodigoCategoriasIntegracao : produtoEditar.CodigoCategoriasIntegracao,
                    CodigoCategoriasIntegracaoAdicionais = produtoEditar.CodigoCategoriasIntegracaoAdicionais,
                    //NOVOS CAMPOS    
                    Modelo = produtoEditar.Modelo,
                    ItensInclusos = produtoEditar.ItensInclusos,
                    TipoGarantia = (TipoGarantiaMercadoLivre)produtoEditar.TipoGarantia,
                    TipoGarantiaPeriodo = (TipoGarantiaMercadoLivrePeriodo)produtoEditar.TipoGarantiaPeriodo,
                    TempoGarantia = produtoEditar.TempoGarantia
                };

                // The default associaProdutoExistente of false sends this through GravarProdutos
                // rather than the integration-code-only update path.
                Gravar(produtoGravar, null, true);
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }
    }
}
