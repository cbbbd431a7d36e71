/*
 * Removes NCM/CEST links of ICMS rules by key, one or many, and lets the caller decide when the
 * removal is saved.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NCMCEST
{
    public class ExcluirRegrasICMSNCMCEST
    {
        private DataBaseEntities _db;

        public ExcluirRegrasICMSNCMCEST(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Finds the record by key, throws RegraDeNegocioException if absent, runs Deleting
        /// validation, then marks it removed; it is saved only when persisteEntidade is true.
        /// </summary>
        public void Excluir(int ncmRegrasICMS, bool persisteEntidade = true)
        {
            var registro = _db.TAB_RegrasICMSNCM.Find(ncmRegrasICMS);
            if (registro == null)
                throw new RegraDeNegocioException("Não foi possível remover, NCM da regra ICMS não encontrada");

            registro.Validar(TipoDeValidacao.Deleting, _db);

            _db.TAB_RegrasICMSNCM.Remove(registro);
            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Each removal skips saving so one SaveChanges commits them all; a missing code throws
        /// before that save, leaving earlier removals pending in the context.
        /// </summary>
        public void Excluir(List<int> codRegrasICMSNCM, bool persisteEntidade = true)
        {
            foreach (var cod in codRegrasICMSNCM)
            {
                Excluir(cod, false);
            }
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
