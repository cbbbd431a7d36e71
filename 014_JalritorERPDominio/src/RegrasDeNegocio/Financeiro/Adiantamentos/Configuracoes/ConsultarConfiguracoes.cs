/*
 * Builds a query for the advance-payment settings screen. It projects each settings row into
 * MV_AdiantamentosConfiguracoes and narrows the rows with a predicate built from the filters. It
 * then orders them by the grid's current sort. Nothing runs against the database here: the caller
 * gets an IQueryable and the SQL executes only when the caller enumerates it.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Adiantamentos.Configuracoes.Entidades;
using System;
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Adiantamentos.Configuracoes
{
    public class ConsultarConfiguracoes
    {
        private DataBaseEntities _db;

        public ConsultarConfiguracoes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public IQueryable<MV_AdiantamentosConfiguracoes> CarregarDados(GridView gvwConfiguracoes, MV_Filtros filtros)
        {
            var lstConfiguracoes = _db.TAB_FinanceiroAdiantamentosConfiguracoes.Select(conf => new MV_AdiantamentosConfiguracoes
            {
                Cod = conf.Cod,
                TipoOperacao = conf.TipoOperacao,
                TipoPedido = conf.TipoPedido,
                FormaPagamento = conf.CodFormasPagamento,
                DiasAteVencimento = conf.DiasAteVencimento,
            });

            // Starting from an always-true predicate lets each later And only narrow the result,
            // so with no optional filters the query is just the operation-type match.
            var expConfigs = LinqKit.PredicateBuilder.True<MV_AdiantamentosConfiguracoes>();

            expConfigs = expConfigs.And(x => x.TipoOperacao == filtros.TipoOperacao);

            // The order-type filter applies only to Pedido operations; for any other operation
            // type, filtros.TipoPedido is ignored.
            if (filtros.TipoOperacao == AdiantamentosTipoOperacao.Pedido)
                expConfigs = expConfigs.And(x => x.TipoPedido == filtros.TipoPedido);

            // A null or empty payment-form list means no payment-form restriction, not "match
            // nothing".
            if (filtros.CodFormasPagamento != null && filtros.CodFormasPagamento.Count > 0)
                expConfigs = expConfigs.And(x => filtros.CodFormasPagamento.Contains(x.FormaPagamento));

            // AsExpandable lets the provider translate the predicate composed by PredicateBuilder,
            // which it could not do from the raw combined expression.
            lstConfiguracoes = lstConfiguracoes.AsExpandable().Where(expConfigs);

            // Any sort expression other than these three, including an empty one before the user
            // sorts, falls to the default newest-Cod-first order.
            switch (gvwConfiguracoes.SortExpression)
            {
                case "TipoOperacao":
                    if (gvwConfiguracoes.SortDirection == SortDirection.Ascending)
                        lstConfiguracoes = lstConfiguracoes.OrderBy(x => x.TipoOperacao);
                    else
                        lstConfiguracoes = lstConfiguracoes.OrderByDescending(x => x.TipoOperacao);
                    break;
                case "FormaPagamento":
                    if (gvwConfiguracoes.SortDirection == SortDirection.Ascending)
                        lstConfiguracoes = lstConfiguracoes.OrderBy(x => x.FormaPagamento);
                    else
                        lstConfiguracoes = lstConfiguracoes.OrderByDescending(x => x.FormaPagamento);
                    break;
                case "DiasAteVencimento":
                    if (gvwConfiguracoes.SortDirection == SortDirection.Ascending)
                        lstConfiguracoes = lstConfiguracoes.OrderBy(x => x.DiasAteVencimento);
                    else
                        lstConfiguracoes = lstConfiguracoes.OrderByDescending(x => x.DiasAteVencimento);
                    break;
                default:
                    lstConfiguracoes = lstConfiguracoes.OrderByDescending(x => x.Cod);
                    break;
            }

            return lstConfiguracoes;
        }
    }
}
