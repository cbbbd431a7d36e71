using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos
{
    public class ConsultaProdutosVariantesAnunciosIntegrar
    {
        /// <summary>
        ///   Instancia do entity
        /// </summary>
        private DataBaseEntities db;

        /// <summary>
        ///   Código do eCommerce que será efetuada a consulta
        /// </summary>
        private int codEcommerce;

        /// <summary>
        /// Construtor
        /// </summary>
        /// <param name="codEcommerce"> Código do eCommerce que será efetuada a consulta </param>
        /// <param name="db"> Entities </param>
        public ConsultaProdutosVariantesAnunciosIntegrar(int codEcommerce, DataBaseEntities db = null)
        {
            this.codEcommerce = codEcommerce;
            // A context given by the caller is shared with it; without one, this instance creates
            // its own.
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// The variants of the selected products (as the product integration reads them), each
        /// with the ad variant already mapped to it on the store, when there is one.
        /// </summary>
        public IEnumerable<MV_ProdutosVarianteIntegrar> CarregarDados(List<FiltrosProdutosIntegrar> produtos)
        {
            List<int> codigos = produtos.Select(x => x.Cod).Distinct().ToList();

            var anunciosVariantes = (from av in db.TAB_ProdutosEcommerceAnunciosVariantes
                                     join an in db.TAB_ProdutosEcommerceAnuncios on av.CodProdutosEcommerceAnuncios equals an.Cod
                                     join pe in db.TAB_ProdutosECommerce on an.CodProdutosEcommerce equals pe.Cod
                                     where pe.CodECommerce == codEcommerce && codigos.Contains(pe.CodProdutos)
                                     select new { pe.CodProdutos, CodProdutosGradeTipo = av.CodProdutosGradeTipo ?? 0, av.Cod, av.CodVarianteIntegracao }).ToList();

            var variantes = new ConsultaProdutosVariantesIntegrar(codEcommerce, db).CarregarDados(produtos, false);
            foreach (var variante in variantes)
            {
                var anuncioVariante = anunciosVariantes.FirstOrDefault(x => x.CodProdutos == variante.CodProdutos && x.CodProdutosGradeTipo == variante.CodProdutosGradeTipo);
                variante.CodProdutosEcommerceVariantes = anuncioVariante?.Cod ?? 0;
                variante.CodigoVarianteIntegracao = anuncioVariante?.CodVarianteIntegracao;
            }

            return variantes;
        }
    }
}
