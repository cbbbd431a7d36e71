/*
 * Removes rule-company link rows by key, one at a time or as a list. Each removal finds the row,
 * throws RegraDeNegocioException if it is absent, runs the deletion validation and then marks the
 * row removed. SaveChanges runs only when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Empresas
{
    public class ExcluirRegrasPisCofinsEmpresas
    {
        private DataBaseEntities _db;

        public ExcluirRegrasPisCofinsEmpresas(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public void Excluir(int codRegrasPisCofinsEmpresas, bool persisteEntidade = true)
        {
            var TAB_RegrasPisCofinsEmpresas = _db.TAB_RegrasPisCofinsEmpresas.Find(codRegrasPisCofinsEmpresas);

            if (TAB_RegrasPisCofinsEmpresas == null)
                throw new RegraDeNegocioException("Não foi possível remover, Empresa não encontrada");

            // Validation runs before Remove, so a rejected deletion leaves the context unchanged
            // for this row.
            TAB_RegrasPisCofinsEmpresas.Validar(TipoDeValidacao.Excluir, _db);
            _db.TAB_RegrasPisCofinsEmpresas.Remove(TAB_RegrasPisCofinsEmpresas);
            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// An empty list removes nothing. With persisteEntidade true it still calls SaveChanges,
        /// which then commits whatever else is pending in _db.
        /// </summary>
        public void Excluir(List<int> codRegrasPisCofinsNaturezaOperacao, bool persisteEntidade = true)
        {
            foreach (var item in codRegrasPisCofinsNaturezaOperacao)
            {
                // Passing false defers saving so the whole list is committed in one SaveChanges.
                // If a later key is missing, the exception stops the loop, and earlier rows stay
                // marked removed but unsaved in the context.
                Excluir(item, false);
            }
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
