/*
 * Loads one document message entity by its code and raises a business-rule error when none exists,
 * so callers never receive null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MensagensDocumentos
{
    public class PesquisarMensagensDocumentos
    {
        private DataBaseEntities _db;

        public PesquisarMensagensDocumentos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_MensagensDocumentos Pesquisar(int cod)
        {
            // Find looks first at entities the context already tracks, so a shared context may
            // return an instance with changes not yet saved.
            var mensagensDocumentos = _db.TAB_MensagensDocumentos.Find(cod);

            if (mensagensDocumentos == null)
                throw new RegraDeNegocioException("Mensagem de documentos não encontrada!");

            return mensagensDocumentos;
        }
    }
}
