/*
 * Deletes nature-of-operation links of Giver routines, either one by its code or all links
 * matching a routine or the session user. Each entity goes through Validar with EXCLUSAO before
 * removal, so a validation that throws stops the delete. ExcluirTodos can defer SaveChanges so the
 * caller commits inside a larger unit of work on the shared context.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver.NaturezasOperacoes
{
    public class ExcluirRotinasAutomaticasGiverNaturezasOperacoes
    {
        private DataBaseEntities _db;

        public ExcluirRotinasAutomaticasGiverNaturezasOperacoes(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Find returns null for an unknown code, and that is turned into a business-rule error
        /// rather than a silent no-op.
        /// </summary>
        public void Excluir(int cod)
        {
            var rotGiverNaturezasOperacoes = _db.TAB_RotinasAutomaticasGiverNaturezasOperacoes.Find(cod);

            if (rotGiverNaturezasOperacoes == null)
                throw new RegraDeNegocioException("Configuração de integração Giver não encontrada para ser excluída.");

            rotGiverNaturezasOperacoes.Validar(TipoDeValidacao.EXCLUSAO, _db);

            _db.TAB_RotinasAutomaticasGiverNaturezasOperacoes.Remove(rotGiverNaturezasOperacoes);

            _db.SaveChanges();
        }

        /// <summary>
        /// Uses the same filter as the query class: a positive routine code selects that routine's
        /// links, otherwise links with the session user's code are selected. Every row is validated
        /// before any removal is marked, so one failure leaves nothing marked for removal.
        /// </summary>
        public void ExcluirTodos(int codConfiguracoesGiver, bool persisteEntidade = true)
        {
            var consultaNaturezasOperacoes = _db.TAB_RotinasAutomaticasGiverNaturezasOperacoes.Select(nat => nat);

            var predicateNaturezasOperacoes = PredicateBuilder.True<TAB_RotinasAutomaticasGiverNaturezasOperacoes>();

            if (codConfiguracoesGiver > 0)
                predicateNaturezasOperacoes = predicateNaturezasOperacoes.And(x => x.CodRotinasAutomaticasGiver == codConfiguracoesGiver);
            else
                predicateNaturezasOperacoes = predicateNaturezasOperacoes.And(x => x.CodUsuarios == _db.SessionUser.Cod);

            // ToList loads the entities so each can be validated and then removed; an empty list
            // removes nothing.
            var naturezasOperacoes = consultaNaturezasOperacoes.AsExpandable().Where(predicateNaturezasOperacoes).ToList();

            naturezasOperacoes.ForEach(x => x.Validar(TipoDeValidacao.EXCLUSAO, _db));

            _db.TAB_RotinasAutomaticasGiverNaturezasOperacoes.RemoveRange(naturezasOperacoes);

            // With false, the removals stay pending in the context until the caller runs
            // SaveChanges.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
