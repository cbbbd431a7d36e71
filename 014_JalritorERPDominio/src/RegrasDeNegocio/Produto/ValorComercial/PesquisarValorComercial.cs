/*
 * Looks up the stored commercial value record of one product in one company.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.ValorComercial
{
    public class PesquisarValorComercial
    {
        private DataBaseEntities _db;

        public PesquisarValorComercial(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_ProdutosValorComercial Pesquisar(int codEmpresas, int codProdutos)
        {
            // Returns the first match, or null when there is none. The query reads the database,
            // so a record added to this context but not yet saved is not found.
            TAB_ProdutosValorComercial tabProdutosValorComercial = _db.TAB_ProdutosValorComercial
                .Where(x => x.CodEmpresas == codEmpresas && x.CodProdutos == codProdutos)
                .FirstOrDefault();

            return tabProdutosValorComercial;
        }
    }
}
