/*
 * Deletes ICMS adjustment document rows by key, one at a time or from a list, and validates each
 * row for deletion before removing it from the context. The list overload removes each row without
 * saving and then calls SaveChanges once at the end. With persisteEntidade false, saving is left
 * to the caller on the same context.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS
{
    public class ExcluirApuracaoICMSAjustesDocumentos
    {
        private DataBaseEntities _db;

        public ExcluirApuracaoICMSAjustesDocumentos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public void Excluir(int cod, bool persisteEntidade)
        {
            var entity = _db.TAB_ICMApuracaoAjustesDocumentos.Find(cod);

            // A missing key throws a business-rule exception. In the list overload this stops the
            // loop, and the earlier removals stay pending in the context.
            if (entity == null)
                throw new RegraDeNegocioException("Documentos do Ajuste da Apuração ICMS não encontrada.");

            entity.Validar(TipoDeValidacao.Deletar, _db);
            _db.TAB_ICMApuracaoAjustesDocumentos.Remove(entity);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        public void Excluir(List<int> ajustesDocumentos, bool persisteEntidade)
        {
            foreach (var cod in ajustesDocumentos)
            {
                this.Excluir(cod, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
