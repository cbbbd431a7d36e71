using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos
{
    /// <summary>
    /// Grain helpers the contract templates call: the sack weight of a grain product.
    /// </summary>
    public class Graos
    {
        private DataBaseEntities _db;

        public Graos(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The product's sack weight in kilograms, whole; 0 when the product has none or does not
        /// exist.
        /// </summary>
        public int PegaPesoSacoProduto(int codProdutos)
        {
            return ConversorHelper.Int(_db.TAB_Produtos.Where(x => x.Cod == codProdutos).Select(x => x.PesoSaco).FirstOrDefault());
        }
    }
}
