/*
 * Removes one document-numbering row by its key and throws a business-rule exception when no row
 * matches. With persiste false, the removal is only staged in the context, so the caller can save
 * it together with other changes.
 */
using Evvavex.ClienteInfo;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NumeracaoDocumentos
{
    public class ExcluirNumeracaoDocumentos
    {

        public Repositorio.DataBaseEntities _db;

        public ExcluirNumeracaoDocumentos(Repositorio.DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new Repositorio.DataBaseEntities();
        }


        public void Excluir(int Cod, bool persiste)
        {

            // Find looks the row up by primary key.
            TAB_NumeracaoDocumentos numerador = _db.TAB_NumeracaoDocumentos.Find(Cod);

            if (numerador == null)
                throw new RegraDeNegocioException("Não foram encontrados dados a serem excluídos.");

            _db.TAB_NumeracaoDocumentos.Remove(numerador);

            if (persiste)
                _db.SaveChanges();
        }

    }
}
