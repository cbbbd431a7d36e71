using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.ValorComercial.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.ValorComercial
{
    /// <summary>
    /// Consultar o valor comercial de um produto utilizado no 
    /// apoio da entrada de nota fiscal de mercadoria.
    /// </summary>
    public class ConsultarValorComercial
    {
        /// <summary>
        /// Variável local para armazenar a conexão com o banco de 
        /// dados.
        /// </summary>
        DataBaseEntities _db;

        /// <summary>
        /// O construtor.
        /// </summary>
        /// <param name="db">A conexão com o banco de dados.</param>
        public ConsultarValorComercial(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Carrega os dados a partir do empresa e do produto.
        /// </summary>
        /// <param name="codEmpresas">O código da empresa.</param>
        /// <param name="codProdutos">O código do produto.</param>
        /// <returns></returns>
        public IQueryable<MV_ValorComercial> CarregarDados(int codEmpresas, int codProdutos)
        {
            // The query is deferred, so it runs on _db only when enumerated and the context must
            // still be open then. No match yields an empty sequence, not an error. Every row
            // returned shares the same company and product codes.
            var query =
                from v in _db.TAB_ProdutosValorComercial
                where 
                    v.CodEmpresas == codEmpresas
                    && v.CodProdutos == codProdutos
                orderby v.CodEmpresas, v.CodProdutos
                
                select
                new MV_ValorComercial
                {
                    ValorComercial = v.ValorComercial,
                    ValorMedioComercial = v.ValorMedioComercial
                };

            return query;
        }
    }
}
