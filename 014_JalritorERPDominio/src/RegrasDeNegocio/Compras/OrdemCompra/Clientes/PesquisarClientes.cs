/*
 * Finds the client row for a given purchase order and client, or null when there is none.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Clientes
{
    public class PesquisarClientes
    {
        private DataBaseEntities _db;

        public PesquisarClientes(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        public ModelERP.TAB_OrdemCompraClientes Pesquisar(int codOrdemCompra, int codCliente)
        {
            return _db.TAB_OrdemCompraClientes
                .Where(cli => (cli.CodOrdemCompra ?? 0) == codOrdemCompra && (cli.CodClientes ?? 0)== codCliente)
                .FirstOrDefault();
        }
    }
}
