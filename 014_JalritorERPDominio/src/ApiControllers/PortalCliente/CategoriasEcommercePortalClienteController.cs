/*
 * Serves a portal-client GET request for one e-commerce's categories. The action validates the
 * request, opens a database context and hands it to a helper. The helper reads the e-commerce's
 * category source, builds a filter from it, runs the category query and maps each row into a
 * response object. Business-rule exceptions become 400 responses with their message, and any other
 * exception becomes a 500.
 */
using Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Categorias;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Categorias.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Http;
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente
{
    [RoutePrefix("api")]
    public class CategoriasEcommercePortalClienteController : ApiController
    {
        [HttpGet]
        [Route("CategoriasEcommercePortalCliente")]
        public IHttpActionResult GetCategorias_V1([FromUri] int codEcommerce)
        {
            DataBaseEntities db = null;
            try
            {
                // Validation comes before the context is created, so the database is touched only
                // after this call returns normally.
                new ValidaRequisicaoApi().Validar(this.Request, TipoAPI.PortalCliente);

                db = new DataBaseEntities();

                List<EcommerceCategorias> categorias = GetCategorias(db, codEcommerce);

                return Ok(categorias);
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        private List<EcommerceCategorias> GetCategorias(DataBaseEntities db, int codEcommerce)
        {
            MV_FiltroECommerceCategorias filtro = new MV_FiltroECommerceCategorias();
            TAB_ECommerce eCommerce = new PesquisarECommerce(db).Pesquisar(codEcommerce);

            filtro.CodECommerce = codEcommerce;

            // The e-commerce's category source sets the filter flag: false selects categories
            // registered for the store, and true selects product groups. Any other value leaves
            // the flag at its default.
            switch (eCommerce.OrigemCategorias)
            {
                case OrigemCategorias.CadastrarCategorias:
                    filtro.ProdutosGruposECommerce = false;
                    break;
                case OrigemCategorias.UtilizarGrupoProdutos:
                    filtro.ProdutosGruposECommerce = true;
                    break;
            }

            List<MV_EcommerceCategorias> categorias = new ConsultarCategorias(db).CarregarDados(filtro).ToList();

            // The response keeps only the code, parent code, description and level position of
            // each category.
            return categorias.Select(cat => new EcommerceCategorias
            {
                Cod = cat.Cod,
                CodCategoriaPai = cat.CodCategoriaPai,
                Descricao = cat.Descricao,
                NivelPosicao = cat.NivelPosicao
            }).ToList();
        }
    }

    public class Enumerados
    {
        /// <summary>
        /// Product sort options numbered from 1, each with a Description holding its display text.
        /// </summary>
        public enum OrdenacaoProdutos
        {
            [Description("Maior preço")]
            MaiorPreco = 1,

            [Description("Menor preço")]
            MenorPreco = 2,

            [Description("Ordem alfabética")]
            OrdemAlfabetica = 3
        }
    }
}
