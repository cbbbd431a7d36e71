/*
 * Deletes one document message by code. It loads the row, runs the entity's delete validation
 * against the same context, then removes the row and saves at once.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MensagensDocumentos
{
    public class ExcluirMensagensDocumentos
    {
        private DataBaseEntities _db;

        public ExcluirMensagensDocumentos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int cod)
        {
            // Find returns null when no row has this code; that is turned into a business-rule
            // error before validation runs.
            var mensagensDocumentos = _db.TAB_MensagensDocumentos.Find(cod);

            if (mensagensDocumentos == null)
                throw new RegraDeNegocioException("Mensagem de documentos não encontrada!");

            // A validation failure throws before Remove, so nothing is deleted.
            mensagensDocumentos.Validar(Util.TipoDeValidacao.Excluir, _db);

            _db.TAB_MensagensDocumentos.Remove(mensagensDocumentos);
            _db.SaveChanges();
        }
    }
}
