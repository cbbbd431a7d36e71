/*
 * Builds deferred Entity Framework queries that list library content items as cards. Each item is
 * left-joined to its link rows for one user code or one activity code, and the rows are then
 * narrowed by a predicate built from MV_Filtros. Both loaders use the same card projection and end
 * by applying RetornaFiltrosConsulta through LinqKit's AsExpandable, so the composed expression
 * can be expanded before translation. Nothing executes until the caller enumerates the returned
 * IQueryable.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Cards.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Linq;
using System.Web;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Cards
{
    public class ConsultarCardsBibliotecas
    {
        DataBaseEntities _db;

        /// <summary>
        /// Creates its own context when none is supplied; passing one lets callers run these
        /// queries inside a shared context.
        /// </summary>
        public ConsultarCardsBibliotecas(DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities(); else _db = db;
        }

        #region Carregar
        /// <summary>
        /// Left join by user: an item with no matching link still yields one card with CodVinculado
        /// 0 and Vinculado false, while an item with two matching links yields two cards. Because a
        /// null CodUsuarios is coalesced to 0, a codigo of 0 matches links that have no user.
        /// </summary>
        public IQueryable<MV_CardsBibliotecas> CarregarDadosPorCodUsuarios(MV_Filtros mvFiltros, int codigo)
        {
            var atividades = _db.crm_TAB_BibliotecaConteudo.SelectMany(documentos =>
            _db.crm_TAB_AtividadesBibliotecaConteudo.Where(v => v.CodBibliotecaConteudo == documentos.Cod && (v.CodUsuarios ?? 0) == codigo).DefaultIfEmpty(), (documentos, docVinculados) => new MV_CardsBibliotecas
            {
                Cod = documentos.Cod,
                Titulo = documentos.Titulo,
                Texto = documentos.Texto.Substring(0, 1000),
                CodVinculado = docVinculados == null ? 0 : docVinculados.Cod,
                Vinculado = (docVinculados == null ? 0 : (int?)docVinculados.Cod ?? 0) > 0,
                CodBibliotecaConteudoStatus = documentos.CodBibliotecaConteudoStatus,
                CodContas = documentos.CodClientes ?? 0,
                CodProdutos = documentos.CodProdutos ?? 0,
                CodProdutosItem = documentos.CodProdutosItem ?? 0,
                CodProdutosSubItem = documentos.CodProdutosSubItem ?? 0,
                CodProdutosItemQuartoNivel = documentos.CodProdutosQuartoNivel ?? 0
            });

            return atividades.AsExpandable().Where(RetornaFiltrosConsulta(mvFiltros));
        }

        /// <summary>
        /// Same left join keyed on the activity code, with the same codigo 0 rule. It orders by the
        /// item's total link count across all activities, so heavily linked items come first.
        /// </summary>
        public IQueryable<MV_CardsBibliotecas> CarregarDadosPorCodAtividades(MV_Filtros mvFiltros, int codigo)
        {
            var atividades = _db.crm_TAB_BibliotecaConteudo.SelectMany(documentos =>
            _db.crm_TAB_AtividadesBibliotecaConteudo.Where(v => v.CodBibliotecaConteudo == documentos.Cod && (v.CodAtividades ?? 0) == codigo).DefaultIfEmpty(),
            (documentos, docVinculados) => new { documentos, docVinculados })
            .OrderByDescending(h => h.documentos.crm_TAB_AtividadesBibliotecaConteudo.Count())
            .Select(o => new MV_CardsBibliotecas
            {
                Cod = o.documentos.Cod,
                Titulo = o.documentos.Titulo,
                Texto = o.documentos.Texto.Substring(0, 1000),
                CodVinculado = o.docVinculados == null ? 0 : o.docVinculados.Cod,
                Vinculado = (o.docVinculados == null ? 0 : (int?)o.docVinculados.Cod ?? 0) > 0,
                CodBibliotecaConteudoStatus = o.documentos.CodBibliotecaConteudoStatus,
                CodContas = o.documentos.CodClientes ?? 0,
                CodProdutos = o.documentos.CodProdutos ?? 0,
                CodProdutosItem = o.documentos.CodProdutosItem ?? 0,
                CodProdutosSubItem = o.documentos.CodProdutosSubItem ?? 0,
                CodProdutosItemQuartoNivel = o.documentos.CodProdutosQuartoNivel ?? 0
            });

            return atividades.AsExpandable().Where(RetornaFiltrosConsulta(mvFiltros));
        }

        /// <summary>
        /// Starts from an always-true predicate, so with no flags set every card passes. Each
        /// enabled condition is ANDed onto it.
        /// </summary>
        private System.Linq.Expressions.Expression<Func<MV_CardsBibliotecas, bool>> RetornaFiltrosConsulta(MV_Filtros mvFiltros)
        {
            System.Linq.Expressions.Expression<Func<MV_CardsBibliotecas, bool>> predicado = PredicateBuilder.True<MV_CardsBibliotecas>();

            // Applies even when CodContas is 0, which then matches items whose client was null and
            // projected as 0.
            if (mvFiltros.ListarAtividadesSomenteClienteSelecionado)
                predicado = predicado.And(x => x.CodContas == mvFiltros.CodContas);

            // Each product level is filtered only when its code is positive. For example,
            // CodProdutos 5 with CodProdutosItem 0 keeps every card under product 5, whatever its
            // item.
            if (mvFiltros.ListarAtividadesSomenteItemSelecionado)
            {
                if (mvFiltros.CodProdutos > 0)
                    predicado = predicado.And(x => x.CodProdutos == mvFiltros.CodProdutos);

                if (mvFiltros.CodProdutosItem > 0)
                    predicado = predicado.And(x => x.CodProdutosItem == mvFiltros.CodProdutosItem);

                if (mvFiltros.CodProdutosSubItem > 0)
                    predicado = predicado.And(x => x.CodProdutosSubItem == mvFiltros.CodProdutosSubItem);

                if (mvFiltros.CodProdutosItemQuartoNivel > 0)
                    predicado = predicado.And(x => x.CodProdutosItemQuartoNivel == mvFiltros.CodProdutosItemQuartoNivel);
            }

            return predicado;
        }
        #endregion
    }
}
