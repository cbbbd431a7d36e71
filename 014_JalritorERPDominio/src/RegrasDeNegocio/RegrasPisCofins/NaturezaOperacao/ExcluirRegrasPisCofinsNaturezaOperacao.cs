/*
 * Removes links between PIS/COFINS rules and naturezas de operação by primary key. Each entity is
 * validated for deletion before it is marked removed on the context. A list of keys goes through
 * the single-key overload without saving, then is saved once at the end, so all removals are
 * committed in a single SaveChanges call.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NaturezaOperacao
{
    public class ExcluirRegrasPisCofinsNaturezaOperacao
    {
        private DataBaseEntities _db;

        public ExcluirRegrasPisCofinsNaturezaOperacao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// With persisteEntidade false, the removal stays pending on _db until a later SaveChanges
        /// on the same context.
        /// </summary>
        public void Excluir(int codRegrasPisCofinsNaturezaOperacao, bool persisteEntidade = true)
        {
            TAB_RegrasPisCofinsNaturezaOperacao regrasPisCofinsNaturezaOperacao = _db.TAB_RegrasPisCofinsNaturezaOperacao.Find(codRegrasPisCofinsNaturezaOperacao);

            // A key that does not exist raises RegraDeNegocioException instead of being ignored.
            if (regrasPisCofinsNaturezaOperacao == null)
                throw new RegraDeNegocioException("Não foi possível remover, natureza de operação da regra PisCofins não encontrada");

            // Validation runs before Remove, so a validation exception leaves the entity tracked
            // and not marked for deletion.
            regrasPisCofinsNaturezaOperacao.Validar(TipoDeValidacao.Excluir, _db);
            _db.TAB_RegrasPisCofinsNaturezaOperacao.Remove(regrasPisCofinsNaturezaOperacao);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        public void Excluir(List<int> codRegrasPisCofinsNaturezaOperacao, bool persisteEntidade = true)
        {
            // If any key fails, the exception stops the loop and nothing is saved here, but
            // earlier removals stay pending on the shared context.
            foreach (int cod in codRegrasPisCofinsNaturezaOperacao)
            {
                Excluir(cod,persisteEntidade:false);
            }
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
