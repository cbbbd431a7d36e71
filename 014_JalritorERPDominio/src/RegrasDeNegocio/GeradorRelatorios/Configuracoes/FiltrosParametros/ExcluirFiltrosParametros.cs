/*
 * Deletes report-generator filter/parameter rows through one EF context, either by key, by entity
 * or in bulk. The int overload looks the row up and passes it to the entity overload. The entity
 * overload rejects a missing row, runs the entity's Excluir validation and marks the row removed.
 * ExcluirTodos collects the matching rows and sends each one down that same path without saving.
 * SaveChanges runs only when persisteEntidade is true, so a caller that passes false must save the
 * context itself, and several deletions can then commit together.
 */
using System.Linq;
using System.Transactions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using LinqKit;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros
{
    public class ExcluirFiltrosParametros
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Uses the caller's context when one is given, so the deletions join the caller's unit of
        /// work; otherwise a new context is created.
        /// </summary>
        public ExcluirFiltrosParametros(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Executa exclusão de registro.
        /// </summary>
        /// <param name="codFiltrosParametros"></param>
        /// <param name="persisteEntidade"></param>
        public void Excluir(int codFiltrosParametros, bool persisteEntidade = true)
        {
            // Find returns null for an unknown key, and the overload below turns that into a
            // RegraDeNegocioException.
            TAB_GeradorRelatoriosFiltrosParametros tabGeradorRelatoriosFiltrosParametros = _db.TAB_GeradorRelatoriosFiltrosParametros.Find(codFiltrosParametros);

            Excluir(tabGeradorRelatoriosFiltrosParametros, persisteEntidade);
        }

        /// <summary>
        /// Executa exclusão de registro.
        /// </summary>
        /// <param name="tabGeradorRelatoriosFiltrosParametros"></param>
        /// <param name="persisteEntidade"></param>
        public void Excluir(TAB_GeradorRelatoriosFiltrosParametros tabGeradorRelatoriosFiltrosParametros, bool persisteEntidade)
        {
            if (tabGeradorRelatoriosFiltrosParametros == null)
                throw new RegraDeNegocioException("Filtro/parâmetro do gerador de relatórios não encontrado para ser excluído.");

            // Validation runs before Remove, so if a rule fails the row is not marked for
            // deletion.
            tabGeradorRelatoriosFiltrosParametros.Validar(Jalritor.Util.TipoDeValidacao.Excluir, _db);
            _db.TAB_GeradorRelatoriosFiltrosParametros.Remove(tabGeradorRelatoriosFiltrosParametros);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Exceclui todos os filtros e parâmetros de uma determinado rgistro ou que não foram salvos.
        /// </summary>
        /// <param name="codGeradorRelatorios"></param>
        /// <param name="persisteEntidade"></param>
        public void ExcluirTodos(int codGeradorRelatorios, bool persisteEntidade)
        {
            List<TAB_GeradorRelatoriosFiltrosParametros> consultaTodos = new List<TAB_GeradorRelatoriosFiltrosParametros>();
            var consulta = (from ger in _db.TAB_GeradorRelatoriosFiltrosParametros
                            select ger);
            var filtro = PredicateBuilder.True<TAB_GeradorRelatoriosFiltrosParametros>();

            // A positive code selects every row of that report. Zero or a negative code selects
            // only the session user's rows that have no report yet; for example,
            // codGeradorRelatorios = 0 removes just the current user's unsaved rows.
            if (codGeradorRelatorios > 0)
                filtro = filtro.And(x => x.CodGeradorRelatorios == codGeradorRelatorios);
            else
                filtro = filtro.And(x => x.CodGeradorRelatorios == null && x.CodUsuarios == _db.SessionUser.Cod);

            // AsExpandable lets LinqKit inline the PredicateBuilder expression so EF can translate
            // it. ToList runs the query first, so the removals below do not change a query that is
            // still being enumerated.
            consultaTodos = consulta.AsExpandable().Where(filtro).ToList();
            // Passing false defers saving, so all removals commit in the single SaveChanges below.
            consultaTodos.ForEach(x => Excluir(x, false));

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
