/*
 * Deletes cargo insurance rows, either one row by key after validation or every row of the session
 * user not yet tied to an MDFe. Both paths save only when persisteEntidade is true, so a caller
 * can commit the removal together with other changes.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MDFe.SeguroCarga
{
    public class ExcluirSeguroCarga
    {
        private DataBaseEntities _db;

        public ExcluirSeguroCarga(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int cod, bool persisteEntidade)
        {
            var seguro = _db.TAB_MDFeSeguroCarga.Find(cod);

            if (seguro == null)
                throw new RegraDeNegocioException("Nenhum seguro encontrado para excluir");

            // Removal comes before Validar, so validation sees the entity already marked as
            // deleted; if it throws, Attach puts the entity back as unchanged and the exception is
            // rethrown.
            _db.TAB_MDFeSeguroCarga.Remove(seguro);
            try
            {
                seguro.Validar(TipoDeValidacao.Excluir, _db);
            }
            catch
            {
                _db.TAB_MDFeSeguroCarga.Attach(seguro);
                throw;
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }

        public void ExcluirPendentesUsuario(bool persisteEntidade = true)
        {
            // A null CodUsuarios is compared as 0, and a null CodMDFe means the row is not yet
            // linked to a manifest.
            var lista = _db.TAB_MDFeSeguroCarga.Where(sc => (sc.CodUsuarios ?? 0) == _db.SessionUser.Cod && sc.CodMDFe == null).ToList();

            _db.TAB_MDFeSeguroCarga.RemoveRange(lista);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
