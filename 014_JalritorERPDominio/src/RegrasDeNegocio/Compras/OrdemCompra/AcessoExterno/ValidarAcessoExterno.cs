/*
 * Checks whether an external quotation link may still be used by a supplier. Validar first
 * requires one row that matches the access code, order, client and token together. It then refuses
 * the link once this client has any positive price on the order's items. Each failure is a
 * business-rule error with a message for the user.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.AcessoExterno
{
    public class ValidarAcessoExterno
    {
        private DataBaseEntities _db;

        public ValidarAcessoExterno(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        public void Validar(int cod, int codOrdemCompra, int codClientes, string token)
        {
            var countOrdemCompraAcessExterno = _db.TAB_OrdemCompraAcessoExterno
                .Where(acess => acess.Cod == cod && acess.CodOrdemCompras == codOrdemCompra && acess.CodClientes == codClientes && token.Equals(acess.Token))
                .Select(acess => acess.Cod)
                .Count();

            // A wrong token, or a code that belongs to another order or client, gives the same
            // count of zero.
            if (countOrdemCompraAcessExterno == 0)
                throw new RegraDeNegocioException("Cotação não encontrada solicite um novo link de acesso com o cliente.");

            int statusOrdemCompra = _db.TAB_OrdemCompra.Where(x => x.Cod == codOrdemCompra).FirstOrDefault().Status;

            //Validar se alguns dos produtos já não tinha sido cotado.
            int countOrdemCompraItens = (
                from oci in this._db.TAB_OrdemCompraItens
                join ocp in this._db.TAB_OrdemCompraPrecos on oci.Cod equals ocp.CodOrdemCompraItens
                where ocp.CodClientes == codClientes && oci.CodOrdemCompra == codOrdemCompra
                        && (ocp.Preco ?? 0) > 0
                select ocp.Cod
            ).Count();

            // Null prices count as zero, so only a price above zero closes the link. For example,
            // one item quoted at 12.50 makes the count 1 and throws.
            if (countOrdemCompraItens > 0)
                throw new RegraDeNegocioException("Cotação não está mais disponível para realizar alterações.");

        }
    }
}
