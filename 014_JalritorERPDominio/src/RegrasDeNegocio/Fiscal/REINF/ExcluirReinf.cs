/*
 * Deletes one REINF record by key: it throws when the record is missing, runs removal validation,
 * removes it and saves unless the caller defers the save.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public class ExcluirReinf
    {
        private DataBaseEntities _db;

        public ExcluirReinf(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codReinf, bool persiste = true)
        {
            var entidade = _db.TAB_Reinf.Find(codReinf);
            if (entidade == null)
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Registro do Reinf não foi encontrado para realizar a exclusão.");

            entidade.Validar(Util.TipoDeValidacao.Remocao, _db);

            _db.TAB_Reinf.Remove(entidade);

            // With persiste false, the removal stays pending on the shared context for the caller
            // to commit.
            if (persiste)
                _db.SaveChanges();
        }
    }
}
