/*
 * Reads agrochemical products and their crops from the portal client and maps them to the local
 * MV_Produto and MV_ProdutoCultura view models. Buscar forwards the filters and paging, returns an
 * empty list when there are no results, and gives every row the same badge CSS class based on the
 * current skin layout.
 */
using System.Collections.Generic;
using System.Linq;
using AppPortalTO = Jalritor.Util.AppPortal.Agrotoxico.Entidades.MV_Produto;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicosPortal
{
    public class Produtos
    {
        public List<Entidades.MV_Produto> Buscar(Repositorio.DataBaseEntities db, string filtroMapa = "", 
            string filtroDescricao = "", int pagina = 1, int tamanhoPagina = 20)
        {
            try
            {
                var lista = new Jalritor.Util.AppPortal.Agrotoxico.Produtos().Buscar(filtroMapa, filtroDescricao, pagina, tamanhoPagina);

                // A null or empty portal result becomes an empty list, so callers never receive
                // null from this path.
                if (lista == null || lista.Count == 0)
                    return new List<Entidades.MV_Produto>();

                // Computed once per call: the Light layout gives "badge badge-grey-light", and any
                // other layout gives "badge badge-grey".
                var cssPrincipioAtivo = new ERP.Dominio.RegrasDeNegocio.Usuario.Skin().RetornaTipoLayout() == 
                    ERP.Dominio.RegrasDeNegocio.Usuario.Skin.TipoLayoutEnum.Light ? "badge badge-grey-light" : "badge badge-grey";

                var retorno = lista.Select(prod => new Entidades.MV_Produto
                {
                    Cod = prod.Cod,
                    Descricao = prod.Descricao,
                    CssPrincipioAtivo = cssPrincipioAtivo,
                    PrincipioAtivo = prod.PrincipioAtivo, 
                    Mapa = prod.Mapa,
                    UnidadeVenda = prod.UnidadeVenda
                }).ToList();

                return retorno;
            }
            catch (System.Exception exc)
            {
                // Unlike the diagnosis classes, this passes the caught exception itself as the
                // inner exception, which keeps its stack trace.
                throw new RegraDeNegocioException(exc.Message, exc);
            }
        }

        public List<Entidades.MV_ProdutoCultura> BuscarCulturas(int codProduto)
        {
            try
            {
                var lista = new Jalritor.Util.AppPortal.Agrotoxico.ProdutoCulturas().BuscarPorProduto(codProduto);

                // Each portal culture maps field for field; this method takes no empty-list
                // shortcut.
                var retorno = lista.Select(cul => new Entidades.MV_ProdutoCultura
                {
                    Cod = cul.Cod,
                    CodProduto = cul.CodProduto,
                    Produto = cul.Produto,
                    Cultura = cul.Cultura,
                    TipoAplicacao = cul.TipoAplicacao,
                    Mapa = cul.Mapa
                }).ToList();

                return retorno;
            }
            catch (System.Exception exc)
            {
                throw new RegraDeNegocioException(exc.Message, exc);
            }
        }
    }
}
