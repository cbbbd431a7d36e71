/*
 * Reads currency quotations from the database context through one class that either receives a
 * context or creates its own. CarregarDados builds a list by joining quotations to companies and
 * currencies, adds optional date and currency filters with LinqKit, then sorts by a column name.
 * RetornaCotacaoAnterior and RetornaCotacaoExistente each look up one quotation by date, company
 * and currency. RetornaCotacaoDiaControleFaturamento finds a currency from the grain type or the
 * product, then reads that day's quotation and the currency's maximum bonus. The first three
 * methods turn a zero company code into null on the caller's filter object, so the caller sees
 * that change after the call.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using LinqKit;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Cotacoes
{
    public class ConsultarCotacoes
    {
        DataBaseEntities _db;

        /// <summary>
        /// When no context is passed, the instance creates its own DataBaseEntities, and every
        /// query in the class runs on that one context.
        /// </summary>
        public ConsultarCotacoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public List<MV_Cotacoes> CarregarDados(FiltrosCotacoes filtros, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // Zero stands for no company, so it is replaced by null and the filter below compares
            // against null rather than zero.
            if (filtros.CodEmpresas == 0)
                filtros.CodEmpresas = null;

            // Each SelectMany with DefaultIfEmpty acts as a left join, so a quotation with no
            // matching company or currency is still listed with a null Empresa or Moeda. A missing
            // company code or value becomes 0.
            IQueryable<MV_Cotacoes> retorno = _db.TAB_Cotacoes.Where(x => x.CodEmpresas == filtros.CodEmpresas)
            .SelectMany(cot => _db.TAB_Empresas.Where(x => x.Cod == cot.CodEmpresas).DefaultIfEmpty()
           , (cot, emp) => new { cot, emp })
           .SelectMany(x0 => _db.TAB_Moedas.Where(x => x.Cod == x0.cot.CodMoedas).DefaultIfEmpty()
           , (x0, mo) => new MV_Cotacoes
           {
               Cod = x0.cot.Cod,
               CodEmpresas = x0.cot.CodEmpresas ?? 0,
               Empresa = x0.emp.Descricao,
               CodMoedas = (int?)mo.Cod,
               Moeda = mo.Descricao,
               Valor = x0.cot.Valor ?? 0,
               Data = x0.cot.Data,
               Editar = false,
           });


            // Starting from an always-true predicate lets each optional condition be ANDed on.
            // With no date and no positive currency code, every joined row passes.
            var filtro = LinqKit.PredicateBuilder.True<MV_Cotacoes>();
            if (filtros.Data != null)
                filtro = filtro.And(x => x.Data == filtros.Data);

            if (filtros.CodMoedas > 0)
                filtro = filtro.And(x => x.CodMoedas == filtros.CodMoedas);

            // AsExpandable lets LinqKit expand the combined predicate into an expression the query
            // provider can translate.
            retorno = retorno.AsExpandable().Where(filtro);

            // Only these three names honour direcaoOrdem. Any other value, including the empty
            // default, sorts by Cod ascending. For example, ordem "Moeda" with Descending still
            // returns rows in ascending Cod order.
            switch (ordem)
            {
                case "Cod":
                    retorno = direcaoOrdem == SortDirection.Ascending ? retorno.OrderBy(x => x.Cod) : retorno.OrderByDescending(x => x.Cod);
                    break;
                case "CodMoedas":
                    retorno = direcaoOrdem == SortDirection.Ascending ? retorno.OrderBy(x => x.CodMoedas) : retorno.OrderByDescending(x => x.CodMoedas);
                    break;
                case "CodEmpresas":
                    retorno = direcaoOrdem == SortDirection.Ascending ? retorno.OrderBy(x => x.CodEmpresas) : retorno.OrderByDescending(x => x.CodEmpresas);
                    break;

                default:
                    retorno = retorno.OrderBy(x => x.Cod);
                    break;
            }

            return retorno.ToList();
        }

        public MV_Cotacoes RetornaCotacaoAnterior(FiltrosCotacoes filtros)
        {
            MV_Cotacoes retorno = new MV_Cotacoes();
            decimal valor = 0;
            if (filtros.CodEmpresas == 0)
                filtros.CodEmpresas = null;

            // Takes the latest quotation strictly before the given date for the same company and
            // currency, and skips rows whose value is null or not above zero.
            MV_Cotacoes cotacao = (from cot in _db.TAB_Cotacoes
                                   where cot.Data < filtros.Data
                                      && cot.CodEmpresas == filtros.CodEmpresas
                                      && cot.CodMoedas == filtros.CodMoedas
                                      && cot.Valor > 0
                                   orderby cot.Data descending
                                   select new MV_Cotacoes
                                   {
                                       Cod = cot.Cod,
                                       Valor = cot.Valor
                                   }).FirstOrDefault();
            if (cotacao != null)
                valor = cotacao.Valor.GetValueOrDefault();

            // The returned object carries only Valor. When no earlier quotation exists, Valor is 0
            // and Cod keeps its default.
            retorno.Valor = valor;
            return retorno;
        }

        public MV_Cotacoes RetornaCotacaoExistente(FiltrosCotacoes filtros)
        {
            if (filtros.CodEmpresas == 0)
                filtros.CodEmpresas = null;

            // Requires an exact date match and fills only Cod. The result is null when that day
            // has no quotation, so callers can tell whether a record already exists.
            IQueryable<MV_Cotacoes> retorno = (from cot in _db.TAB_Cotacoes
                                               where cot.Data == filtros.Data
                                                     && cot.CodEmpresas == filtros.CodEmpresas
                                                     && cot.CodMoedas == filtros.CodMoedas
                                               select new MV_Cotacoes
                                               {
                                                   Cod = cot.Cod,
                                               }).AsQueryable();

            return retorno.FirstOrDefault();
        }

        /// <summary>
        /// Rotina que retorna os valores de cotação e bonificação máxima de uma data específica, de acordo com a configuração da espécie
        /// </summary>
        /// <param name="filtros"></param>
        /// <returns></returns>
        public MV_CotacaoDiaControleFaturamento RetornaCotacaoDiaControleFaturamento(FiltrosCotacoes filtros)
        {
            int codMoedas = 0;
            decimal valorBonificacao = 0;
            decimal valorCotacao = 0;

            // A null setting counts as control disabled.
            bool controlaCotacao = _db.ConfGraos.HabilitaControleMoedasCotacao ?? false;
            MV_CotacaoDiaControleFaturamento dados = new MV_CotacaoDiaControleFaturamento();

            if (filtros.CodNaturezaOperacao > 0)
            {
                // FirstOrDefault returns null when the operation is not marked as purchase or
                // purchase with fixation. The test !(null > 0) is true, so control is switched
                // off.
                int? codNatOpe = _db.TAB_NaturezaOperacaoGraos.Where(x => x.CodNaturezaOperacao == filtros.CodNaturezaOperacao
                                                   && (x.Compra == 1 || x.CompraFixacao == 1)).Select(x => x.CodNaturezaOperacao).FirstOrDefault();
                //Não irá controlar a bonificação e o valor da cotação caso a operação seja diferente de compra e cfo
                if (!(codNatOpe > 0))
                    controlaCotacao = false;
            }

            if (filtros.CodCulturasTiposGrao > 0)
            {
                codMoedas = _db.TAB_CulturasTiposGrao.Where(x => x.Cod == filtros.CodCulturasTiposGrao).Select(x => x.CodMoedas).FirstOrDefault() ?? 0;
            }

            //Existent cenarios que a espécie pode estar para classificação ao invés de carregada no itemde controle de faturamento
            if (codMoedas == 0)
            {
                // Falls back to the product's currency when no grain type was given or the grain
                // type has none.
                codMoedas = _db.TAB_ProdutosGraos.Where(x => x.CodProdutos == filtros.CodProdutos).Select(x => x.CodMoedas).FirstOrDefault() ?? 0;
            }

            if (codMoedas > 0)
            {
                // Ordering by company code descending and taking one row picks a single quotation
                // among the company's own and the company-less ones. Through DefaultIfEmpty, a
                // currency with no quotation that day still yields its maximum bonus, with a null
                // value that becomes 0.
                var cotacao = (from mo in _db.TAB_Moedas.Where(x => x.Cod == codMoedas)
                               from co in _db.TAB_Cotacoes.Where(x => x.CodMoedas == mo.Cod
                                                            && (x.CodEmpresas == filtros.CodEmpresas || x.CodEmpresas == null)
                                                            && x.Data == filtros.Data).OrderByDescending(x => x.CodEmpresas).Take(1).DefaultIfEmpty()
                               select new
                               {
                                   valorCotacao = co.Valor,
                                   valorBonificacao = mo.BonificacaoMaxima
                               }).FirstOrDefault();

                if (cotacao != null)
                {
                    valorBonificacao = cotacao.valorBonificacao ?? 0;
                    valorCotacao = cotacao.valorCotacao ?? 0;
                }
            }

            // The flag is only reported here. The values are filled whenever a currency is found,
            // whether or not control is enabled.
            dados.ControlaMoedaCotacao = controlaCotacao;
            dados.ValorBonificacao = valorBonificacao;
            dados.ValorCotacao = valorCotacao;
            dados.Data = filtros.Data;
            dados.CodMoedas = codMoedas;

            return dados;
        }
    }
}
