/*
 * Loads one XML-sending routine by key via DbSet.Find and throws a business-rule error when none
 * exists, so callers never handle null. The context comes from the caller for a shared unit of
 * work, or is created here.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioXmlAcode
{
    public class PesquisarRotinasAutomaticasEnvioXmlAcode
    {
        private DataBaseEntities _db;

        public PesquisarRotinasAutomaticasEnvioXmlAcode(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasEnvioXmlAcode Pesquisar(int codRotina)
        {
            var rotina = _db.TAB_RotinasAutomaticasEnvioXmlAcode.Find(codRotina);

            if (rotina == null)
                throw new RegraDeNegocioException("Rotina não encontrada, realize a pesquisa novamente.");

            return rotina;
        }
    }
}
