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
    }
}
