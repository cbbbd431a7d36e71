/*
 * Cancels a purchase requisition and saves immediately. It sets Situacao to Cancelada, stores the
 * reason and validates with TipoDeValidacao.Cancelar. A code that finds nothing is reported as a
 * business-rule error.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras
{
    public class CancelarRequisicoesCompras
    {
        private DataBaseEntities _db;

        public CancelarRequisicoesCompras(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Cancelar(int cod, string motivoCancelamento)
        {
            try
            {
                var requisicaoCompra = _db.TAB_RequisicoesCompras.Find(cod);

                if (requisicaoCompra == null)
                    throw new RegraDeNegocioException("Requisição de compra não encontrada para ser cancelada!");

                // Both fields are set before Validar, so the cancel rules see the new Situacao and
                // the reason together.
                requisicaoCompra.Situacao = RequisicoesComprasSituacao.Cancelada;

                requisicaoCompra.MotivoCancelamento = motivoCancelamento;

                requisicaoCompra.Validar(TipoDeValidacao.Cancelar, _db, "");

                // Only Situacao and MotivoCancelamento are flagged, matching the only two fields
                // assigned above.
                _db.Entry(requisicaoCompra).Property(x => x.Situacao).IsModified = true;
                _db.Entry(requisicaoCompra).Property(x => x.MotivoCancelamento).IsModified = true;

                _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors are rewrapped with the same message and the original as
                // inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
