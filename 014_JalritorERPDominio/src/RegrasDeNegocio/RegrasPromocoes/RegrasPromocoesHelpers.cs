/*
 * Reads promotion rules and product groups from the Entity Framework context, counts units already
 * sold under a rule, and computes a discounted line total. The constructor injects one context,
 * and every query uses it. Each query maps database rows to the shared rule or group types,
 * turning null columns into zero, false or DateTime.MinValue. No method depends on another having
 * run first. RetornaRegraPrazoMaximo and RetornaQuantidadeItensVendidos take rule codes such as
 * the Cod values that RetornaRegras returns.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Entity;
using System.Linq;
using System.Transactions;
using System.Web;
using System.Web.UI;
using Telerik.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPromocoes
{
    public class RegrasPromocoesHelpers
    {
        /// <summary>
        /// Context used by every query in this class; it is set once in the constructor and never
        /// replaced.
        /// </summary>
        private DataBaseEntities _db;
        public RegrasPromocoesHelpers(DataBaseEntities db)
        {
            _db = db;
        }

        public List<Evvavex.RegrasPromocoes.Entidades.Regras> RetornaRegras(List<int> codProdutos, int codEmpresas)
        {
            // Only the date part is kept, so the validity check below compares whole days and
            // includes both DataInicial and DataFinal.
            DateTime dataAtual = DateTime.Now.Date;

            // Left join pairs each rule with each of its company rows, or with null when it has
            // none. A missing or zero CodEmpresas means the rule applies to every company;
            // otherwise it must equal codEmpresas. A rule passes the product test if its
            // CodProdutos is in codProdutos, or if it targets a group, brand or price type. Those
            // targets are not matched against the products here. A rule yields one result per
            // company row that passes, so a rule linked both to company 0 and to codEmpresas comes
            // back twice.
            var retorno = _db.TAB_RegrasPromocoes
                .SelectMany(reg => _db.TAB_RegrasPromocoesEmpresas.Where(x => x.CodRegrasPromocoes == reg.Cod).DefaultIfEmpty()
                    , (reg, regEmp) => new { reg, regEmp }
                )
                .Where(x => x.reg.Ativo == true && dataAtual >= x.reg.DataInicial && dataAtual <= x.reg.DataFinal && (((x.regEmp.CodEmpresas ?? 0) == 0 || (x.regEmp.CodEmpresas ?? 0) == codEmpresas) && (codProdutos.Contains(x.reg.CodProdutos ?? 0) || (x.reg.CodProdutosGrupos ?? 0) > 0 || (x.reg.CodProdutosMarcas ?? 0) > 0 || (x.reg.CodProdutosPrecosTipos ?? 0) > 0)))
                .Select
                (
                    x =>
                    new Evvavex.RegrasPromocoes.Entidades.Regras
                    {
                        Cod = x.reg.Cod,
                        CodProdutos = x.reg.CodProdutos ?? 0,
                        CodProdutosGrupos = x.reg.CodProdutosGrupos ?? 0,
                        Ativo = x.reg.Ativo ?? false,
                        DataInicial = x.reg.DataInicial ?? DateTime.MinValue,
                        DataFinal = x.reg.DataFinal ?? DateTime.MinValue,
                        QuantidadeMinima = x.reg.QuantidadeMinima ?? 0,
                        QuantidadeItensPromocionais = x.reg.QuantidadeItensPromocionais,
                        PercentualDescontoUnitario = x.reg.PercentualDescontoUnitario ?? 0,
                        ValorDescontoUnitario = x.reg.ValorDescontoUnitario ?? 0,
                        PrazoMaximo = x.reg.PrazoMaximo,
                        ConsiderarRegraPorProduto = x.reg.ConsiderarRegraPorProduto ?? false,
                        CodProdutosMarcas = x.reg.CodProdutosMarcas ?? 0,
                        CodProdutosPrecosTipos = x.reg.CodProdutosPrecosTipos ?? 0
                    }
                )
                .AsNoTracking()
                .ToList();

            return retorno;
        }

        /// <summary>
        /// Among the listed active rules, returns the one with the smallest non-negative
        /// PrazoMaximo, or null if none qualifies. Rules with a null PrazoMaximo fail the &gt;= 0
        /// test. For example, rules with limits 30, 0 and null yield the rule with 0. Dates are not
        /// checked here.
        /// </summary>
        public Evvavex.RegrasPromocoes.Entidades.Regras RetornaRegraPrazoMaximo(List<int> codRegras)
        {
            var regraPrazoMaximo = _db.TAB_RegrasPromocoes.Where(reg => reg.Ativo == true && reg.PrazoMaximo >= 0 && codRegras.Contains(reg.Cod)).OrderBy(reg => reg.PrazoMaximo)
                .Select
                (
                    reg =>
                    new Evvavex.RegrasPromocoes.Entidades.Regras
                    {
                        Cod = reg.Cod,
                        CodProdutos = reg.CodProdutos ?? 0,
                        CodProdutosGrupos = reg.CodProdutosGrupos ?? 0,
                        Ativo = reg.Ativo ?? false,
                        DataInicial = reg.DataInicial ?? DateTime.MinValue,
                        DataFinal = reg.DataFinal ?? DateTime.MinValue,
                        QuantidadeMinima = reg.QuantidadeMinima ?? 0,
                        QuantidadeItensPromocionais = reg.QuantidadeItensPromocionais,
                        PercentualDescontoUnitario = reg.PercentualDescontoUnitario ?? 0,
                        ValorDescontoUnitario = reg.ValorDescontoUnitario ?? 0,
                        PrazoMaximo = reg.PrazoMaximo,
                        ConsiderarRegraPorProduto = reg.ConsiderarRegraPorProduto ?? false,
                        CodProdutosMarcas = reg.CodProdutosMarcas ?? 0,
                        CodProdutosPrecosTipos = reg.CodProdutosPrecosTipos ?? 0
                    }
                )
                .FirstOrDefault();

            return regraPrazoMaximo;
        }

        public List<Evvavex.RegrasPromocoes.Entidades.ProdutosGrupos> RetornaGruposProdutos()
        {
            // Sorted by parent code descending, then by own code ascending, and mapped to only
            // those two fields.
            var grupos = _db.TAB_ProdutosGrupos.OrderByDescending(gr => gr.CodGrupoPai)
            .ThenBy(gr => gr.Cod)
            .Select
            (gr => new Evvavex.RegrasPromocoes.Entidades.ProdutosGrupos()
            {
                Cod = gr.Cod,
                CodGrupoPai = gr.CodGrupoPai
            })
            .ToList();

            return grupos;
        }

        /// <summary>
        /// Units already sold under a promotion rule: the order, pre-sale and service-order items
        /// that carry it, less the items of the sale being priced (given per source), whose
        /// quantities the engine counts itself.
        /// </summary>
        public int RetornaQuantidadeItensVendidos(int codRegrasPromocoes, List<int> codPedidosItens, List<int> codPreVendaItens, List<int> codOrdensServicosItens)
        {
            // Sum over no matching rows gives null, so each source falls back to 0.
            decimal pedidos = _db.TAB_PedidosItens.Where(it => it.CodRegrasPromocoes == codRegrasPromocoes && !codPedidosItens.Contains(it.Cod)).Sum(it => it.Quantidade) ?? 0;
            decimal preVendas = _db.TAB_PreVendaItens.Where(it => it.CodRegrasPromocoes == codRegrasPromocoes && !codPreVendaItens.Contains(it.Cod)).Sum(it => it.Quantidade) ?? 0;
            decimal ordensServicos = _db.TAB_OrdensServicosNewProdutos.Where(it => it.CodRegrasPromocoes == codRegrasPromocoes && !codOrdensServicosItens.Contains(it.Cod)).Sum(it => it.Quantidade) ?? 0;

            // The cast drops any fraction of the total, e.g. 2.5 + 1 + 0 becomes 3.
            return (int)(pedidos + preVendas + ordensServicos);
        }

        /// <summary>
        /// Builds the line total step by step, rounding each step to two decimals; null amounts
        /// count as 0. The percentage applies after the promotional discount but before the
        /// per-unit discount and surcharge. Example: quantity 2, unit 10, promo 1, percent 10, unit
        /// discount 0.5, surcharge 0.25 gives 20, then 18, then 16.20, then 15.20, then 15.70.
        /// </summary>
        public decimal CalculaValorTotal(decimal quantidade, decimal? valorUnitario, decimal? percentualDesconto, decimal? valorDescontoUnitario, decimal? valorDescontoPromocaoUnitario, decimal? valorAcrescimoUnitario = null)
        {
            decimal valorTotal = ConversorHelper.Round(quantidade * (valorUnitario ?? 0), 2);

            valorTotal -= ConversorHelper.Round(quantidade * (valorDescontoPromocaoUnitario ?? 0), 2);
            // Percentage is taken from the running total at this point, not from the gross value.
            valorTotal -= ConversorHelper.Round(valorTotal * (percentualDesconto ?? 0) / 100, 2);

            valorTotal -= ConversorHelper.Round(quantidade * (valorDescontoUnitario ?? 0), 2);
            valorTotal += ConversorHelper.Round(quantidade * (valorAcrescimoUnitario ?? 0), 2);

            return valorTotal;
        }
    }
}
