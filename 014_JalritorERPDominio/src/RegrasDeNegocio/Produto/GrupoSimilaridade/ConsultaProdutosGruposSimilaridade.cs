using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.GrupoSimilaridade
{
    /// <summary>
    /// Lists products that share the similarity group of a given product.
    /// </summary>
    public class ConsultaProdutosGruposSimilaridade
    {
        private DataBaseEntities _db;
        
        /// <summary>
        /// Passing a context lets the caller share one unit of work. Otherwise this instance
        /// creates its own.
        /// </summary>
        public ConsultaProdutosGruposSimilaridade(DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities();
            else _db = db;
        }

        /// <summary>
        /// Runs as one query. The result includes the requested product itself, since it shares its
        /// own group; a product without a group gets an empty list.
        /// </summary>
        public List<Entidades.Produto> CarregaDados(int codProduto) {
            return (
                    from prod in _db.TAB_Produtos
                    where prod.GrupoSimilaridade != null && prod.GrupoSimilaridade == 
                    _db.TAB_Produtos
                    .Where(prod2 => prod2.Cod == codProduto)
                    .Select(prod2 => prod2.GrupoSimilaridade).FirstOrDefault()
                    select new Entidades.Produto()
                    {
                        Cod = prod.Cod,
                        Descricao = prod.Descricao
                    })
                    .ToList();
        }
    }
}
