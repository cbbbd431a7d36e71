/*
 * Removes company links from ICMS rules by key. Each row goes through the entity's exclusion
 * validation before it is marked deleted on the context, and saving is optional.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Empresas
{
    public class ExcluirRegrasICMSEmpresas
    {
        DataBaseEntities _db;

        public ExcluirRegrasICMSEmpresas(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// With persisteEntidade false the removal stays pending in the context, so a caller can
        /// commit it with other changes in one SaveChanges.
        /// </summary>
        public void Excluir(int codRegrasICMSEmpresas, bool persisteEntidade = true)
        {
            var regrasICMSEmpresa = _db.TAB_RegrasICMSEmpresas.Find(codRegrasICMSEmpresas);
            if (regrasICMSEmpresa == null)
                throw new RegraDeNegocioException("Não foi possível remover, empresa da regra ICMS não encontrada");

            regrasICMSEmpresa.Validar(TipoDeValidacao.EXCLUIR, _db);

            _db.TAB_RegrasICMSEmpresas.Remove(regrasICMSEmpresa);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        public void Excluir(List<int> codRegrasICMSEmpresas, bool persisteEntidade = true)
        {
            // Each key is removed without saving, so the whole list is committed by a single
            // SaveChanges. If a key is unknown, the exception thrown leaves the earlier removals
            // unsaved.
            foreach (var cod in codRegrasICMSEmpresas)
            {
                Excluir(cod, false);
            }
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
