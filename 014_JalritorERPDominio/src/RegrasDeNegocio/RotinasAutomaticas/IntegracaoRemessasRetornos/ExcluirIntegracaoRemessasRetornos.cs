/*
 * Deletes one integration setting by its code. It looks the setting up, runs delete validation,
 * then removes and saves it, and finally drops its scheduled job when the Hangfire user exists.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.IntegracaoRemessasRetornos
{
    public class ExcluirIntegracaoRemessasRetornos
    {
        private DataBaseEntities _db;

        public ExcluirIntegracaoRemessasRetornos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        public void Excluir(int codRotinasAutomaticas)
        {
            var integracaoRemessasRetornosDB = _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornos.Find(codRotinasAutomaticas);
            // An unknown code raises a business exception instead of failing on null.
            if (integracaoRemessasRetornosDB == null)
                throw new RegraDeNegocioException("Configuração de integração de remessas/retornos não encontrada para ser excluída.");

            // This validation runs before Remove, so any exception it raises leaves the row in
            // place.
            integracaoRemessasRetornosDB.Validar(TipoDeValidacao.Delete, _db);

            _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornos.Remove(integracaoRemessasRetornosDB);
            _db.SaveChanges();

            // The job is removed only after SaveChanges, so a failure here leaves the record
            // already deleted.
            if (new UsuarioHangfire(_db).VerificaUsuarioExiste())
                new Jobs(_db).RemoveJobIntegracaoRemessasRetornos(integracaoRemessasRetornosDB);
        }
    }
}
