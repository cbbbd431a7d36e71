/*
 * Deletes Registro 1601 rows by key, one at a time or from a list, validating each row for
 * deletion against the context first. The list overload removes every entry without saving and
 * then issues a single SaveChanges. Both overloads default persisteEntidade to true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using System.Data.Entity;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601
{
    public class ExcluirRegistro1601
    {
        private DataBaseEntities db;

        public ExcluirRegistro1601(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public void Excluir(int codEFD1601, bool persisteEntidade = true)
        {
            var rEntity = db.TAB_EFDICMS_1601.Find(codEFD1601);
            // An unknown key throws. In the list overload, rows removed before it stay pending in
            // the context and are not saved here.
            if (rEntity == null)
                throw new RegraDeNegocioException("Registro 1601 não foi encontrada para realizar a exclusão.");

            rEntity.Validar(TipoDeValidacao.Deletar, db);
            db.TAB_EFDICMS_1601.Remove(rEntity);
            if (persisteEntidade)
                db.SaveChanges();
        }

        public void Excluir(List<int> listaCodEFD1601, bool persisteEntidade = true)
        {
            foreach (var cod in listaCodEFD1601)
            {
                this.Excluir(cod, false);
            }
            if (persisteEntidade)
                db.SaveChanges();
        }
    }
}
