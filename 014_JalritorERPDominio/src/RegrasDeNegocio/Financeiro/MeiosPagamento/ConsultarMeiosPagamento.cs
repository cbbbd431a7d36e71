/*
 * Builds a deferred query over payment methods, projected to MV_MeiosPagamento, with an optional
 * description filter and a sort chosen by column name. Nothing runs until the caller enumerates
 * the returned IQueryable, so the context in _db must still be usable at that point.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento
{
    public class ConsultarMeiosPagamento
    {
        private DataBaseEntities _db;

        public ConsultarMeiosPagamento(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_MeiosPagamento> CarregarDados(string descricao, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var dados = _db.TAB_MeiosPagamentos.Select(mp => new MV_MeiosPagamento()
            {

                Cod = mp.Cod,
                Ativo = mp.Ativo,
                Descricao = mp.Descricao,
                Abreviatura = mp.Abreviatura

            });

            var predicate = PredicateBuilder.True<MV_MeiosPagamento>();

            if (!string.IsNullOrWhiteSpace(descricao))
                predicate = predicate.And(x => x.Descricao.Contains(descricao));

            // AsExpandable lets LinqKit expand the composed predicate into a plain expression for
            // the provider. With a blank descricao the predicate stays True and every row is kept.
            dados = dados.AsExpandable().Where(predicate);

            // ordem is compared case-sensitively with a column name. For example, "Abreviatura"
            // with Ascending sorts by abbreviation from A to Z, while an empty or unknown name
            // falls through to default.
            switch (ordem)
            {
                case "Descricao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        dados = dados.OrderBy(x => x.Descricao);
                    else
                        dados = dados.OrderByDescending(x => x.Descricao);
                    break;
                case "Abreviatura":
                    if (direcaoOrdem == SortDirection.Ascending)
                        dados = dados.OrderBy(x => x.Abreviatura);
                    else
                        dados = dados.OrderByDescending(x => x.Abreviatura);
                    break;
                // The fallback always sorts by Descricao ascending and ignores direcaoOrdem, even
                // though direcaoOrdem defaults to Descending.
                default:
                    dados = dados.OrderBy(x => x.Descricao);
                    break;
            }

            return dados;
        }
    }
}
