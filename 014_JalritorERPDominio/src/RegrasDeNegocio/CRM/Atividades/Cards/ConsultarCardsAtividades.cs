/*
 * Counts activities for a card by building a LINQ query over activities joined to their types and
 * applying a predicate composed from MV_Filtros. Nullable account and product codes are projected
 * as 0, which the equality filters rely on. The type filter first runs the
 * FUN_AtividadesTiposFilhos table function for the chosen type and restricts the query to the
 * codes it returns. The other two filters switch on by flag.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Cards.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Tags.Entidades;
using System.Linq;
using System.Linq.Expressions;
using System.Data;
using LinqKit;
using System;
using System.Text;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Cards.Configuracoes;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Cards
{
    public class ConsultarCardsAtividades
    {
        DataBaseEntities _db;

        public ConsultarCardsAtividades(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }


        public int RetornaQuantidadeTotalAtividades(MV_Filtros mvFiltros)
        {
            // The inner join drops activities whose type code has no matching type row.
            // AsExpandable lets LinqKit inline the composed predicate so Entity Framework can
            // translate it, and Count runs in the database.
            var atividades = (from ativ in _db.crm_TAB_Atividades
                              join tipo in _db.crm_TAB_AtividadesTipos on ativ.CodAtividadesTipos equals tipo.cod
                              select new MV_CardsAtividades()
                              {
                                  CodContas = ativ.CodContas ?? 0,
                                  CodAtividades = ativ.Cod,
                                  CodAtividadesTipos = tipo.cod,
                                  CodProdutos = ativ.CodProdutos ?? 0,
                                  CodProdutosItem = ativ.CodProdutosItem ?? 0,
                                  CodProdutosSubItem = ativ.CodProdutosSubItem ?? 0,
                                  CodProdutosItemQuartoNivel = ativ.CodProdutosQuartoNivel ?? 0
                              }).AsExpandable();

            return atividades.Where(RetornaFiltrosConsulta(mvFiltros)).Count();
        }

        Expression<Func<MV_CardsAtividades, bool>> RetornaFiltrosConsulta(MV_Filtros mvFiltros)
        {
            // Starting from True means an MV_Filtros with no filter set matches every activity;
            // each And narrows it.
            var filtros = PredicateBuilder.True<MV_CardsAtividades>();

            if (mvFiltros.CodAtividadesTipos > 0)
            {
                StringBuilder dinSql = new StringBuilder();
                dinSql.Clear();
                dinSql.AppendLine(" SELECT codAtividadesTipos ");
                dinSql.AppendLine($" FROM [crm].[FUN_AtividadesTiposFilhos]({mvFiltros.CodAtividadesTipos}) ");
                var dtTabela = _db.GerarTabela(dinSql.ToString(), "tab");
                // The codes are materialized into a list so Contains becomes an IN list in the
                // translated query.
                var codAtividadesTiposFilhos = (from DataRow dr in dtTabela.Rows select dr.Field<int>("codAtividadesTipos")).ToList();
                filtros = filtros.And(x => codAtividadesTiposFilhos.Contains(x.CodAtividadesTipos));
            }

            if (mvFiltros.ListarAtividadesSomenteClienteSelecionado)
                filtros = filtros.And(x => x.CodContas == mvFiltros.CodContas);

            // All four product levels must match exactly. Because nulls are read as 0, a filter of
            // product 10, item 2 and zeros elsewhere matches only activities with no subitem or
            // fourth level.
            if (mvFiltros.ListarAtividadesSomenteItemSelecionado)
                filtros = filtros.And(x => x.CodProdutos == mvFiltros.CodProdutos && x.CodProdutosItem == mvFiltros.CodProdutosItem && x.CodProdutosSubItem == mvFiltros.CodProdutosSubItem && x.CodProdutosItemQuartoNivel == mvFiltros.CodProdutosItemQuartoNivel);

            return filtros;
        }

    }
}
