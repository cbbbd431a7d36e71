/*
 * Changes the Status of an existing purchase requisition and saves at once. The row is loaded by
 * code, given the new status and validated as an update. Status is then flagged modified before
 * SaveChanges.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras
{
    public class AlterarStatusRequisicoesCompras
    {
        private DataBaseEntities _db;

        public AlterarStatusRequisicoesCompras(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void AlterarStatus(int cod, RequisicoesComprasStatus status)
        {
            try
            {
                var requisicaoCompra = _db.TAB_RequisicoesCompras.Find(cod);

                var tipoDeValidacao = TipoDeValidacao.Update;

                requisicaoCompra.Status = status;

                requisicaoCompra.Validar(tipoDeValidacao, _db, "");

                // Flags Status on the entry explicitly. The row came from Find, so the context
                // already tracks it and no other property is assigned here.
                _db.Entry(requisicaoCompra).Property(x => x.Status).IsModified = true;

                _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors are rewrapped with the same message; other exceptions
                // propagate as they are.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
