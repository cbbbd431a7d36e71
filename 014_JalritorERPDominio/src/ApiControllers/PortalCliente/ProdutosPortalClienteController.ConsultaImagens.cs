/*
 * Builds one product's display name, texts and channel-linked image paths for a given e-commerce
 * channel. A single query left-joins the product's channel data and picks the first match, then
 * each image file name is turned into a relative path under the product's code.
 */
using Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;
using System.Web;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente
{
    public partial class ProdutosPortalClienteController : ApiController
    {
        public EcommerceProdutosImagens GetQueryProdutosImagens(DataBaseEntities db, int cod, int codEcommerce)
        {
            var produtos = db.TAB_Produtos;
            // Left join through DefaultIfEmpty, so a product without channel data is still
            // returned.
            var data = (from p in produtos
                        from pe in db.TAB_ProdutosECommerce.Where(x => p.Cod == x.CodProdutos && x.CodECommerce == codEcommerce).DefaultIfEmpty()
                        where p.Cod == cod
                        select new EcommerceProdutosImagens
                        {
                            // Channel description wins when non-empty: "Camisa" with code 5 gives
                            // "Camisa-5"; otherwise the base description is used.
                            Produto = (!string.IsNullOrEmpty(pe.Descricao) ? pe.Descricao : p.Descricao) + "-" + p.Cod,
                            Texto = p.Texto,
                            TextoEcommerce = pe.Texto,
                            Imagens = (from pi in db.TAB_ProdutosImagens
                                       join pie in db.TAB_ProdutosImagensECommerce on pi.Cod equals pie.CodProdutosImagens
                                       where !string.IsNullOrEmpty(pi.NomeArquivo) && pi.CodProdutos == p.Cod && pie.CodECommerce == codEcommerce
                                       select pi.NomeArquivo).ToList()
                        }).FirstOrDefault();
            // If data or Imagens is null, the lifted comparison is false and the loop is skipped.
            for (int i = 0; i < data?.Imagens?.Count; i++)
            {
                // For example, "a.jpg" with cod 5 becomes "../Imagens/Produtos/5/a.jpg".
                data.Imagens[i] = string.Format("../Imagens/Produtos/{0}/{1}", cod, data.Imagens[i]);
            }

            // Null when no product has this code.
            return data;
        }
    }
}
