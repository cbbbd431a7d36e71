/*
 * Builds SQL Server text fragments for a customer's credit limit and financial indicators, and
 * runs none of them. SqlSaldoLimiteCredito puts three pieces together: the validity date from
 * SqlValidadeLimiteCredito, the limit from SqlValorLimiteCredito and the debt from
 * SqlSaldoDevedor. SqlSaldoDevedor in turn adds up the open titles, cheques, pre-sales, orders and
 * renegotiated titles. Every balance builder reads the ControlarLimiteCredito, Canal and
 * GrupoEconomico settings from ConfGeral at call time, together with the instance flag
 * _naoControlarLimiteCreditoGrupoEconomico, to decide which customers are counted. Because that
 * flag lives on the instance, asNaoControlarLimiteCreditoGrupoEconomico must be called before the
 * builders whose output should ignore the economic group. The remaining methods build indicator
 * queries: overdue totals, titles paid on time, the weighted average term of invoices, invoice
 * totals for a period and the date of the last sale.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro
{
    public class Financeiro
    {
        /// <summary>
        /// Supplies the ConfGeral settings and SessionUser read by the builders, and is handed to
        /// Usuario.Permissao in SqlDataUltimaVenda.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// When true, every builder that reads the group setting treats it as off, so the customer
        /// scope falls back to canal or to the single customer. No method here sets it back to
        /// false.
        /// </summary>
        public bool _naoControlarLimiteCreditoGrupoEconomico = false;
        /// <summary>
        /// Reusing the caller's context means the builders read the same session and settings as
        /// the caller. Without an argument, a new DataBaseEntities is created.
        /// </summary>
        public Financeiro(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// Returns the same instance so the call can be chained, for example new
        /// Financeiro(db).asNaoControlarLimiteCreditoGrupoEconomico().SqlSaldoDevedor(...). It only
        /// affects strings built after this call.
        /// </summary>
        public Financeiro asNaoControlarLimiteCreditoGrupoEconomico()
        {
            _naoControlarLimiteCreditoGrupoEconomico = true;
            return this;
        }

        /// <summary>
        /// Returns a bare CASE expression, not a SELECT, for use inside a larger query. The value
        /// is limit minus (debt plus valorVenda). With limit 1000, debt 700 and a sale of 250 the
        /// result is 50; with a sale of 400 it is -100. An expired validity date forces -0.0001, so
        /// the result is negative even when the limit would cover the sale.
        /// </summary>
        public string SqlSaldoLimiteCredito(string codCliente, decimal valorVenda, string codPreVenda = "", string codPedidos = "", string codPedidosItens = "",
           string limiteCredito = "0", string codClientesGrupoEconomico = "0", string validadeLimiteCredito = "")
        {
            StringBuilder sql = new StringBuilder();
            // A missing validity date is replaced by today, so a customer without one is never
            // treated as expired. The embedded fragment must yield a single value for the
            // comparison to work.
            sql.AppendLine(" Case WHEN isnull(( " + SqlValidadeLimiteCredito(codCliente, codClientesGrupoEconomico, validadeLimiteCredito) + "), convert(date, getdate())) < convert(date, getdate()) ");
            sql.AppendLine(" THEN -0.0001 ");
            sql.AppendLine(" ELSE   ");
            sql.AppendLine(" (  ");
            // Passing true makes limit rows whose own validity has passed contribute nothing to
            // the limit.
            sql.AppendLine("     ( " + SqlValorLimiteCredito(codCliente, limiteCredito, true) + " ) ");
            sql.AppendLine("     -  ");
            // Tipo "R" with tipoVencimento 1 counts every open receivable, because SqlSaldoTitulos
            // adds date filters only for 2, 3 and 4. The pre-sale, order and order-item codes are
            // excluded so the sale being checked is not counted twice once valorVenda is added.
            sql.AppendLine("     ( " + SqlSaldoDevedor(codCliente, "R", 1, 0, codPreVenda, true, -1, codPedidos, true, false, codPedidosItens));
            // decimal.ToString follows the current culture, so a decimal comma is turned into a
            // point to form a SQL numeric literal, e.g. 1234,56 becomes 1234.56.
            sql.AppendLine("     + " + valorVenda.ToString().Replace(",", ".") + " ) ");
            sql.AppendLine(" ) END ");
            return sql.ToString();
        }
        /// <summary>
        /// Returns a parenthesised sum expression. Titles are always included. For tipo "R",
        /// cheques are added unless desconsiderarCheques is set. Pre-sales, orders and renegotiated
        /// titles are added only when both the ConfGeral setting and the matching parameter are
        /// true. Any other tipo yields the titles alone.
        /// </summary>
        public string SqlSaldoDevedor(string codClientes, string tipo, int tipoVencimento, int toleranciaAtrazoDias = 0, string codPreVenda = "", bool considerarPreVenda = true, int titulosSituacaoTipo = -1,
            string codPedidos = "", bool considerarPedidos = true, bool desconsiderarCheques = false, string codPedidosItens = "", string codEmpresas = "",
            bool desconsiderarCreditosAdiantamentos = false, bool considerarTitulosRenegociados = false, int tipoDiasToleranciaAtrasoTitulos = 0)
        {
            StringBuilder sql = new StringBuilder();
            sql.AppendLine(" ( ");
            sql.AppendLine(SqlSaldoTitulos(codClientes, tipo, tipoVencimento, toleranciaAtrazoDias, titulosSituacaoTipo, codEmpresas, desconsiderarCreditosAdiantamentos, considerarTitulosRenegociados, tipoDiasToleranciaAtrasoTitulos));
            sql.AppendLine(" ) ");

            // Cheques, pre-sales and orders are only ever added to receivable balances.
            if (tipo == "R")
            {
                if (!desconsiderarCheques)
                {
                    sql.AppendLine(" + ( ");
                    sql.AppendLine(SqlSaldoCheques(codClientes, tipoVencimento, toleranciaAtrazoDias, codEmpresas, tipoDiasToleranciaAtrasoTitulos));
                    sql.AppendLine(" ) ");
                }
                // The non-short-circuit & reads the configuration value even when
                // considerarPreVenda is false; the result is the same as with &&.
                if (_db.ConfGeral.ConsiderarPreVendasLimiteCredito.Bool() & considerarPreVenda)
                {
                    sql.AppendLine(" + ( ");
                    sql.AppendLine(SqlSaldoPreVenda(codClientes, codPreVenda, codEmpresas));
                    sql.AppendLine(" ) ");
                }
                if (_db.ConfGeral.ConsiderarPedidosLimiteCredito.Bool() & considerarPedidos)
                {
                    sql.AppendLine(" + ( ");
                    sql.AppendLine(SqlSaldoPedidos(codClientes, codPedidos, codPedidosItens, codEmpresas));
                    sql.AppendLine(" ) ");
                }
                // When this same pair of conditions holds, SqlSaldoTitulos drops titles that have
                // a CodFinanceiroTitulosRenegociacao. They are added back here through
                // SqlSaldoRenegociados, which applies no tolerance and filters by date only for
                // tipoVencimento 3 or 4.
                if (_db.ConfGeral.BloquearVendaClientesComTitulosRenegociados.Bool() & considerarTitulosRenegociados)
                {
                    sql.AppendLine(" + ( ");
                    sql.AppendLine(SqlSaldoRenegociados(codClientes, codEmpresas, tipo, tipoVencimento));
                    sql.AppendLine(" ) ");
                }
            }
            return sql.ToString();
        }
        /// <summary>
        /// Returns a full SELECT of the open balance, Valor minus ValorPago. A title of 500 with
        /// 200 paid contributes 300, and with no matching rows the sum is 0. The tipoVencimento
        /// values 2, 3 and 4 add date filters; any other value counts all open titles.
        /// </summary>
        public string SqlSaldoTitulos(string codClientes, string tipo, int tipoVencimento, int toleranciaAtrazoDias = 0, int titulosSituacaoTipo = -1, string codEmpresas = "", bool desconsiderarCreditosAdiantamentos = false, bool considerarTitulosRenegociados = false, int tipoDiasToleranciaAtrasoTitulos = 0)
        {
            bool ControlarLimiteCredito = _db.ConfGeral.ControlarLimiteCredito.Bool();
            bool ControlarLimiteCreditoCanal = _db.ConfGeral.ControlarLimiteCreditoCanal.Bool();
            bool ControlarLimiteCreditoGrupoEconomico = _db.ConfGeral.ControlarLimiteCreditoGrupoEconomico.Bool();
            // The instance flag overrides the group setting read on the line above, so a caller
            // can switch group scope off without changing ConfGeral.
            if (_naoControlarLimiteCreditoGrupoEconomico)
            {
                ControlarLimiteCreditoGrupoEconomico = false;
            }
            StringBuilder sql = new StringBuilder();

            sql.AppendLine(" Select isnull(sum(tit.Valor - isnull(tit.ValorPago,0)),0) As SaldoTotal ");
            sql.AppendLine(" From TAB_FinanceiroTitulos tit ");
            sql.AppendLine(" Inner Join TAB_Clientes cli On cli.Cod = tit.CodClientes ");
            // Upper-casing tipo lets "r" match stored "R".
            sql.AppendLine(" Where tit.Tipo = '" + tipo.ToUpper() + "' ");
            // Renegotiated titles are left out here only when SqlSaldoDevedor will add them
            // separately through SqlSaldoRenegociados.
            if (_db.ConfGeral.BloquearVendaClientesComTitulosRenegociados.Bool() &
                considerarTitulosRenegociados)
                sql.AppendLine(" and tit.CodFinanceiroTitulosRenegociacao = 0 ");
            // Canal scope takes precedence over group scope, and both apply only when
            // ControlarLimiteCredito is on. Otherwise codClientes is compared with =, so in that
            // case it must hold a single code.
            if (ControlarLimiteCredito & ControlarLimiteCreditoCanal)
            {
                sql.AppendLine(" and (" + SQLClienteCanal("cli", codClientes) + ")");
            }
            else if (ControlarLimiteCredito & ControlarLimiteCreditoGrupoEconomico)
                sql.AppendLine(" and tit.CodClientes in (" + SQLGrupoEconomico(codClientes, true) + ")");
            else
                sql.AppendLine(" and tit.CodClientes = " + codClientes);

            // codEmpresas is a comma-separated list of codes; an empty string means every company.
            if (codEmpresas != "") sql.AppendLine(" and tit.CodEmpresas in (" + codEmpresas + ") ");
            // Situations whose Tipo is '99' are excluded only on request. Situations flagged
            // NaoConsiderarLimiteCredito, on the next line, are always excluded.
            if (desconsiderarCreditosAdiantamentos) sql.AppendLine(" and tit.CodFinanceiroTitulosSituacao NOT IN (Select Cod From TAB_FinanceiroTitulosSituacao Where Tipo = '99') ");
            sql.AppendLine(" And tit.CodFinanceiroTitulosSituacao NOT IN (Select Cod From TAB_FinanceiroTitulosSituacao Where NaoConsiderarLimiteCredito = 1) ");
            // The tolerance is capped at DateHelper's day count from DateTime.MinValue to now.
            // This keeps DateTime.Now.AddDays(-toleranciaAtrazoDias) inside the DateTime range,
            // where AddDays would otherwise throw ArgumentOutOfRangeException.
            int totalDias = DateHelper.DateDiff(DateHelper.DateInterval.DIAS, DateTime.MinValue, DateTime.Now);
            if (toleranciaAtrazoDias > totalDias)
                toleranciaAtrazoDias = totalDias;
            // Tipo 2 keeps titles whose programmed date is before now minus the tolerance; with
            // tolerance 5 on the 10th, only dates before the 5th remain. When
            // tipoDiasToleranciaAtrasoTitulos is nonzero, the days subtracted come from
            // DateHelper.DiasCorridos instead of the raw tolerance.
            if (tipoVencimento == 2)
            {
                if (tipoDiasToleranciaAtrasoTitulos == 0)
                    sql.AppendLine(" and tit.DataProgramacao < convert(datetime, '" + FormatHelper.Data(DateTime.Now.AddDays(-toleranciaAtrazoDias), FormatHelper.FormatData.DB_DatabaseTime) + "', 103)");
                else
                    sql.AppendLine(" and tit.DataProgramacao < convert(datetime, '" + FormatHelper.Data(DateTime.Now.AddDays(-DateHelper.DiasCorridos(DateTime.Now, toleranciaAtrazoDias, false, true)), FormatHelper.FormatData.DB_DatabaseTime) + "', 103)");
            }
            // Same cut-off as tipo 2, but applied to the due date instead of the programmed date.
            if (tipoVencimento == 4)
            {
                if (tipoDiasToleranciaAtrasoTitulos == 0)
                    sql.AppendLine(" and tit.DataVencimento < convert(datetime, '" + FormatHelper.Data(DateTime.Now.AddDays(-toleranciaAtrazoDias), FormatHelper.FormatData.DB_DatabaseTime) + "', 103)");
                else
                    sql.AppendLine(" and tit.DataVencimento < convert(datetime, '" + FormatHelper.Data(DateTime.Now.AddDays(-DateHelper.DiasCorridos(DateTime.Now, toleranciaAtrazoDias, false, true)), FormatHelper.FormatData.DB_DatabaseTime) + "', 103)");
            }
            // Tipo 3 keeps only titles programmed from now on, with no tolerance.
            if (tipoVencimento == 3)
                sql.AppendLine(" and tit.DataProgramacao >= convert(datetime, '" + FormatHelper.Data(DateTime.Now, FormatHelper.FormatData.DB_DatabaseTime) + "', 103)");

            // The default -1 accepts any situation. Any other value must equal the Tipo of the
            // title's situation, read through a scalar subquery.
            if (titulosSituacaoTipo > -1)
                sql.AppendLine(" and (Select ts.Tipo From TAB_FinanceiroTitulosSituacao ts where ts.Cod = tit.CodFinanceiroTitulosSituacao)  = " + titulosSituacaoTipo);

            return sql.ToString();
        }
        /// <summary>
        /// Returns a full SELECT summing received cheques that are not liquidated, scoped the same
        /// way as the titles. Cheques carry a single Vencimento date, so tipoVencimento 2 and 4
        /// share one filter. Unlike the titles, the tolerance is not capped here.
        /// </summary>
        public string SqlSaldoCheques(string codClientes, int tipoVencimento, int toleranciaAtrazoDias = 0, string codEmpresas = "", int tipoDiasToleranciaAtrasoTitulos = 0)
        {
            bool ControlarLimiteCredito = _db.ConfGeral.ControlarLimiteCredito.Bool();
            bool ControlarLimiteCreditoCanal = _db.ConfGeral.ControlarLimiteCreditoCanal.Bool();
            bool ControlarLimiteCreditoGrupoEconomico = _db.ConfGeral.ControlarLimiteCreditoGrupoEconomico.Bool();
            if (_naoControlarLimiteCreditoGrupoEconomico)
            {
                ControlarLimiteCreditoGrupoEconomico = false;
            }
            StringBuilder sql = new StringBuilder();

            sql.AppendLine(" Select isnull(sum(ch.valor),0) as SaldoTotal ");
            sql.AppendLine(" From TAB_Cheques ch ");
            sql.AppendLine(" Inner Join TAB_Clientes cli on cli.Cod = ch.CodClientes ");
            sql.AppendLine(" Where ch.tipo = 'R' ");
            // Same precedence as for titles: canal, then economic group, then the single customer.
            if (ControlarLimiteCredito & ControlarLimiteCreditoCanal)
            {
                sql.AppendLine(" and (" + SQLClienteCanal("cli", codClientes) + ")");
            }
            else if (ControlarLimiteCredito & ControlarLimiteCreditoGrupoEconomico)
            {
                sql.AppendLine(" and ch.CodClientes in (" + SQLGrupoEconomico(codClientes, true) + ") ");
            }
            else
            {
                sql.AppendLine(" and ch.CodClientes = " + codClientes);
            }

            if (codEmpresas != "") sql.AppendLine(" and ch.CodEmpresas in (" + codEmpresas + ") ");

            // Both overdue modes compare against now minus the tolerance, or minus DiasCorridos
            // when tipoDiasToleranciaAtrasoTitulos is nonzero.
            if (tipoVencimento == 2 | tipoVencimento == 4)
            {
                if (tipoDiasToleranciaAtrasoTitulos == 0)
                {
                    sql.AppendLine(" and ch.Vencimento < convert(datetime,'" + FormatHelper.Data(DateTime.Now.AddDays(-toleranciaAtrazoDias), FormatHelper.FormatData.DB_DatabaseTime) + "',103)");
                }
                else
                {
                    sql.AppendLine(" and ch.Vencimento < convert(datetime,'" + FormatHelper.Data(DateTime.Now.AddDays(-DateHelper.DiasCorridos(DateTime.Now, toleranciaAtrazoDias, false, true)), FormatHelper.FormatData.DB_DatabaseTime) + "',103)");
                }

            }
            if (tipoVencimento == 3)
            {
                sql.AppendLine(" and ch.Vencimento >= convert(datetime,'" + FormatHelper.Data(DateTime.Now, FormatHelper.FormatData.DB_DatabaseTime) + "',103)");
            }
            // A Liquidado value of NULL counts as not liquidated.
            sql.AppendLine(" and isnull(ch.Liquidado,0) = 0 ");
            return sql.ToString();
        }
        /// <summary>
        /// Returns a full SELECT of the open balance of titles that carry a renegotiation code;
        /// these are the rows SqlSaldoTitulos drops. tipo is used as passed, without upper-casing.
        /// tipoVencimento 3 or 4 keeps only titles not yet due by programmed or due date, and the
        /// default 0 adds no date filter.
        /// </summary>
        public string SqlSaldoRenegociados(string codClientes, string codEmpresas = "", string tipo = "R", int tipoVencimento = 0)
        {
            bool ControlarLimiteCredito = _db.ConfGeral.ControlarLimiteCredito.Bool();
            bool ControlarLimiteCreditoCanal = _db.ConfGeral.ControlarLimiteCreditoCanal.Bool();
            bool ControlarLimiteCreditoGrupoEconomico = _db.ConfGeral.ControlarLimiteCreditoGrupoEconomico.Bool();
            if (_naoControlarLimiteCreditoGrupoEconomico)
            {
                ControlarLimiteCreditoGrupoEconomico = false;
            }
            StringBuilder sql = new StringBuilder();
            sql.AppendLine(" Select isnull(sum(tit.Valor - isnull(tit.ValorPago,0)),0) As SaldoTotal  ");
            sql.AppendLine(" From TAB_FinanceiroTitulos tit" +
                           "  Inner Join TAB_Clientes cli On cli.Cod = tit.CodClientes  ");

            sql.AppendLine(" Where tit.CodFinanceiroTitulosRenegociacao > 0");
            sql.AppendLine("  And tit.Tipo = '" + tipo + "' ");
            if (ControlarLimiteCredito &
                ControlarLimiteCreditoCanal)
                sql.AppendLine(" and (" + SQLClienteCanal("cli", codClientes) + ")");
            else if (ControlarLimiteCredito &
                     ControlarLimiteCreditoGrupoEconomico)
                sql.AppendLine(" and tit.CodClientes in (" + SQLGrupoEconomico(codClientes, true) + ")");
            else
                sql.AppendLine(" and tit.CodClientes = " + codClientes);
            if (tipoVencimento == 3)
                sql.AppendLine(" and tit.DataProgramacao >= convert(datetime, '" + FormatHelper.Data(DateTime.Now, FormatHelper.FormatData.DB_DatabaseTime) + "', 103)");
            else if (tipoVencimento == 4)
                sql.AppendLine(" and tit.DataVencimento >= convert(datetime, '" + FormatHelper.Data(DateTime.Now, FormatHelper.FormatData.DB_DatabaseTime) + "', 103)");
            if (codEmpresas != "") sql.AppendLine(" and tit.CodEmpresas in (" + codEmpresas + ") ");
            return sql.ToString();
        }
        /// <summary>
        /// Returns a full SELECT of the undelivered value of sale orders. Each item contributes its
        /// unit value times its open quantity: ValorTotal 100 over Quantidade 10 with 4 delivered
        /// gives 10 × 6 = 60. A 5 discount and a 2 surcharge then give 57. An order with no
        /// qualifying items gets a NULL inner sum, so the outer Sum skips it, surcharge included.
        /// </summary>
        public string SqlSaldoPedidos(string codClientes, string codPedidos = "", string codPedidosItens = "", string codEmpresas = "")
        {
            bool ControlarLimiteCredito =
               _db.ConfGeral.ControlarLimiteCredito.Bool();
            bool ControlarLimiteCreditoCanal =
                _db.ConfGeral.ControlarLimiteCreditoCanal.Bool();
            bool ControlarLimiteCreditoGrupoEconomico =
                _db.ConfGeral.ControlarLimiteCreditoGrupoEconomico.Bool();
            if (_naoControlarLimiteCreditoGrupoEconomico)
            {
                ControlarLimiteCreditoGrupoEconomico = false;
            }
            StringBuilder sql = new StringBuilder();
            sql.AppendLine(" Select isnull(Sum(TotalVenda),0) as TotalVenda ");
            sql.AppendLine(" From(	");
            sql.AppendLine("       Select ");
            sql.AppendLine("            (Select Sum(Valor) ");
            // The CASE guards against division by zero, although only items with Quantidade > 0
            // are selected in any case.
            sql.AppendLine("                From (SELECT Case When it.Quantidade <> 0 then (isnull(it.ValorTotal,0) / it.Quantidade) * ");
            sql.AppendLine("                        (it.Quantidade - isnull(it.QuantidadeEntregue,0)) Else 0 End as Valor");
            sql.AppendLine("                      From TAB_PedidosItens it ");
            sql.AppendLine("                      where it.codPedidos = ped.Cod ");
            // Items with a CodNotasItensOrigem are left out of the open value.
            sql.AppendLine("                      and isnull(it.CodNotasItensOrigem,0) = 0 ");
            sql.AppendLine("                      and it.Quantidade > 0 ");
            // The item codes may be separated by semicolons, so "12;15" becomes "12,15" for the
            // NOT IN list.
            if (codPedidosItens != string.Empty) sql.AppendLine(" and it.Cod not in (" + codPedidosItens.Replace(";", ",") + ") ");
            sql.AppendLine("                   ) as Valor ");
            sql.AppendLine("            ) ");
            sql.AppendLine(" - Isnull(ped.Descontos, 0) ");
            sql.AppendLine(" + Isnull(ped.Acrescimos, 0) As TotalVenda ");
            sql.AppendLine(" From TAB_Pedidos ped ");
            sql.AppendLine(" Inner Join TAB_PedidosStatus st On st.Cod = ped.Status ");
            // The customer join is added only in canal scope, the only branch below that refers to
            // alias cli.
            if (ControlarLimiteCredito & ControlarLimiteCreditoCanal) sql.AppendLine(" Inner Join TAB_Clientes cli On cli.Cod = ped.CodClientes ");
            sql.AppendLine(" Where isnull(st.NaoConsiderarLimiteCredito,0) = 0 ");
            sql.AppendLine(" And ped.Situacao = 'N' ");
            sql.AppendLine(" and ped.Tipo = 'V' ");
            if (ControlarLimiteCredito & ControlarLimiteCreditoCanal)
                sql.AppendLine(" and (" + SQLClienteCanal("cli", codClientes) + ")");
            else if (ControlarLimiteCredito & ControlarLimiteCreditoGrupoEconomico)
                sql.AppendLine("    and ped.CodClientes in (" + SQLGrupoEconomico(codClientes, true) + ") ");
            else
                sql.AppendLine("    and ped.CodClientes = " + codClientes);
            // Excluding the listed orders keeps an order from being counted against its own limit
            // when SqlSaldoLimiteCredito adds its value separately.
            if (codPedidos != "")
                sql.AppendLine("    And ped.Cod not in ( " + codPedidos.Replace(";", ",") + ") ");
            if (codEmpresas != "")
                sql.AppendLine("    And ped.CodEmpresas in ( " + codEmpresas + ") ");
            // SQL Server requires an alias on the derived table.
            sql.AppendLine(" ) TotalVenda ");
            return sql.ToString();
        }
        /// <summary>
        /// Returns a full SELECT of open pre-sale value: item totals plus ICMS ST, FCP ST and IPI,
        /// plus freight, minus discount. Items of 200 with 20 ST and 10 IPI, freight 15 and
        /// discount 5 give 240. The isnull around the item subquery lets a pre-sale without items
        /// still contribute freight minus discount.
        /// </summary>
        public string SqlSaldoPreVenda(string codClientes, string codPreVenda = "", string codEmpresas = "")
        {
            bool ControlarLimiteCredito =
               _db.ConfGeral.ControlarLimiteCredito.Bool();
            bool ControlarLimiteCreditoCanal =
                _db.ConfGeral.ControlarLimiteCreditoCanal.Bool();
            bool ControlarLimiteCreditoGrupoEconomico =
                _db.ConfGeral.ControlarLimiteCreditoGrupoEconomico.Bool();
            if (_naoControlarLimiteCreditoGrupoEconomico)
            {
                ControlarLimiteCreditoGrupoEconomico = false;
            }

            StringBuilder sql = new StringBuilder();
            sql.AppendLine(" Select isnull(Sum(pre.TotalVenda),0) as TotalVenda From (");
            sql.AppendLine("    Select isnull((Select Sum(isnull(it.Total,0) + isnull(it.ValorICMSST,0) + isnull(it.ValorICMSFCPST,0) + isnull(it.ValorIPI,0)) ");
            sql.AppendLine("                   From TAB_PreVendaItens it ");
            sql.AppendLine("                   Where it.CodPreVenda = p.Cod),0) ");
            sql.AppendLine("     + isnull(p.ValorFrete, 0) - ISNULL(p.ValorDesconto, 0) as TotalVenda ");
            sql.AppendLine("    From TAB_PreVenda p ");
            sql.AppendLine("    Inner Join TAB_Clientes cli on cli.Cod = p.CodClientes ");
            sql.AppendLine("    Inner Join TAB_PreVendaConfiguradorStatus st on st.Cod = p.Status ");
            // Only pre-sales with Status of at least 2 are counted, and a NULL status counts as 0.
            sql.AppendLine("    where isnull(p.Status,0) >= 2 ");
            sql.AppendLine("    And isnull(st.NaoConsiderarLimiteCredito,0) = 0 ");
            sql.AppendLine("    And p.Situacao = 'N' ");

            if (ControlarLimiteCredito & ControlarLimiteCreditoCanal) sql.AppendLine(" and (" + SQLClienteCanal("cli", codClientes) + ")");
            else if (ControlarLimiteCredito & ControlarLimiteCreditoGrupoEconomico)
                sql.AppendLine(" and p.CodClientes in (" + SQLGrupoEconomico(codClientes, true) + ")");
            else
                sql.AppendLine(" and p.CodClientes = " + codClientes);

            // Semicolon-separated codes are converted to a comma list, as for orders.
            if (codPreVenda != "")
                sql.AppendLine(" And p.Cod not in ( " + codPreVenda.Replace(";", ",") + ") ");
            if (codEmpresas != "")
                sql.AppendLine(" And p.CodEmpresas in ( " + codEmpresas + ") ");
            sql.AppendLine(" ) as pre ");

            return sql.ToString();
        }
        /// <summary>
        /// Returns a bare boolean condition. The row under the alias matches if it is the customer,
        /// the customer's canal, a customer whose canal is this customer, or a customer sharing its
        /// canal. Callers wrap it in parentheses because its ORs would otherwise escape the
        /// surrounding AND.
        /// </summary>
        public string SQLClienteCanal(string aliasCliente, string codClientes)
        {
            StringBuilder sql = new StringBuilder();
            sql.AppendLine(aliasCliente + ".Cod = " + codClientes);
            // With customers 5 (no canal), 10 and 11 (both with canal 5), code 10 matches 10, then
            // 5 here, then 11 on the last line.
            sql.AppendLine("        Or " + aliasCliente + ".Cod = (select CodClientesCanal from TAB_Clientes cn where cn.cod = " + codClientes + ")");
            sql.AppendLine("        Or " + aliasCliente + ".CodClientesCanal = " + codClientes);
            // The > 0 test means a customer without a canal gets no value from the subquery, so
            // customers whose CodClientesCanal is 0 are not matched together.
            sql.AppendLine("        Or " + aliasCliente + ".CodClientesCanal = (select CodClientesCanal from TAB_Clientes cn where cn.cod = " + codClientes + " and cn.codclientesCanal > 0)");
            return sql.ToString();
        }
        /// <summary>
        /// Returns a SELECT of the CodClientesGrupoEconomico codes linked to codClientes in
        /// TAB_ClientesGrupoEconomico. retornaSomenteCodigo yields the single column that an IN
        /// list needs; otherwise the customer description is joined in. With validarDataValidade, a
        /// NULL validity counts as current.
        /// </summary>
        public string SQLGrupoEconomico(string codClientes, bool retornaSomenteCodigo = false, bool validarDataValidade = false)
        {
            StringBuilder sql = new StringBuilder();
            sql.AppendLine(" Select g.CodClientesGrupoEconomico as Cod ");
            if (!retornaSomenteCodigo)
                sql.AppendLine(" , cli.Descricao");
            sql.AppendLine(" From TAB_ClientesGrupoEconomico g ");
            if (!retornaSomenteCodigo)
                sql.AppendLine(" Inner Join TAB_Clientes cli on g.CodClientesGrupoEconomico = cli.Cod");
            sql.AppendLine(" Where g.CodClientes = " + codClientes);
            if (validarDataValidade)
                sql.AppendLine(" And CAST(ISNULL(g.ValidadeLimiteCredito, GETDATE()) as DATE) >= CAST(GETDATE() as DATE) ");
            return sql.ToString();
        }
        /// <summary>
        /// Returns an expression for the validity date: a full SELECT in canal scope, a bare CASE
        /// in group scope, and a SELECT or a literal otherwise. A validadeLimiteCredito containing
        /// a point is inserted into the SQL unchanged, so the caller must pass SQL-valid text. The
        /// default contains a point, but SqlSaldoLimiteCredito passes "", which leads to the table
        /// lookup.
        /// </summary>
        public string SqlValidadeLimiteCredito(string codClientes, string codClientesGrupoEconomico = "0", string validadeLimiteCredito = "01.01.1900")
        {
            StringBuilder sql = new StringBuilder();
            bool ControlarLimiteCredito = _db.ConfGeral.ControlarLimiteCredito.Bool();
            bool ControlarLimiteCreditoCanal = _db.ConfGeral.ControlarLimiteCreditoCanal.Bool();
            bool ControlarLimiteCreditoGrupoEconomico = _db.ConfGeral.ControlarLimiteCreditoGrupoEconomico.Bool();
            if (_naoControlarLimiteCreditoGrupoEconomico)
            {
                ControlarLimiteCreditoGrupoEconomico = false;
            }
            // Canal is checked before group here, while SqlValorLimiteCredito checks group first.
            // When both settings are on, the validity date comes from the canal and the limit from
            // the group.
            if (ControlarLimiteCredito & ControlarLimiteCreditoCanal)
            {
                sql.AppendLine(" Select ");
                // A customer with a canal takes the canal's validity date, otherwise its own; the
                // left join keeps customers that have no canal.
                sql.AppendLine(" ( Case WHEN canal.Cod > 0 then canal.ValidadeLimiteCredito else cli.ValidadeLimiteCredito end ) as ValidadeLimiteCredito ");
                sql.AppendLine("  From TAB_Clientes cli ");
                sql.AppendLine("       Left Join TAB_Clientes canal on canal.Cod = cli.CodClientesCanal ");
                sql.AppendLine(" where cli.Cod = " + codClientes);
            }
            else if (ControlarLimiteCredito & ControlarLimiteCreditoGrupoEconomico)
            {
                // codClientesGrupoEconomico is compared in SQL, so the default "0" falls to the
                // ELSE branch.
                sql.AppendLine(" Case WHEN " + codClientesGrupoEconomico + " > 0 ");
                sql.AppendLine(" then ( select ValidadeLimiteCredito from TAB_Clientes cn where cn.cod = " + codClientesGrupoEconomico + " ) ");
                if (validadeLimiteCredito.Contains("."))
                {
                    sql.AppendLine(" else " + validadeLimiteCredito);
                }
                else
                {
                    sql.AppendLine("else ( Select ValidadeLimiteCredito From TAB_Clientes cli  ");
                    sql.AppendLine(" Where cli.Cod = " + codClientes + " ) ");
                }
                sql.AppendLine(" end ");
            }
            else
            {
                if (validadeLimiteCredito.Contains("."))
                {
                    sql.AppendLine(" " + validadeLimiteCredito + " ");
                }
                else
                {
                    sql.AppendLine(" Select ValidadeLimiteCredito From TAB_Clientes cli ");
                    sql.AppendLine(" Where cli.Cod = " + codClientes);
                }
            }
            return sql.ToString();
        }
        /// <summary>
        /// Returns the limit expression. In group scope it is the sum of ValorLimiteCredito over
        /// the listed codes, so codClientes may be a comma list. In canal scope it is the canal's
        /// limit, or the customer's own when there is no canal. Otherwise it is a literal or the
        /// customer's LimiteCredito. In every case an expired row makes the result 0 through
        /// isnull.
        /// </summary>
        public string SqlValorLimiteCredito(string codClientes, string limiteCredito = "0", bool validarDataValidade = true)
        {
            StringBuilder sql = new StringBuilder();
            bool ControlarLimiteCredito = _db.ConfGeral.ControlarLimiteCredito.Bool();
            bool ControlarLimiteCreditoCanal = _db.ConfGeral.ControlarLimiteCreditoCanal.Bool();
            bool ControlarLimiteCreditoGrupoEconomico = _db.ConfGeral.ControlarLimiteCreditoGrupoEconomico.Bool();
            if (_naoControlarLimiteCreditoGrupoEconomico)
            {
                ControlarLimiteCreditoGrupoEconomico = false;
            }
            // Group is tested before canal, the reverse of the order in SqlValidadeLimiteCredito
            // and in the balance builders.
            if (ControlarLimiteCredito & ControlarLimiteCreditoGrupoEconomico)
            {
                sql.AppendLine(" Select isnull(Sum(g.ValorLimiteCredito),0) as LimiteCredito ");
                sql.AppendLine(" From TAB_ClientesGrupoEconomico g ");
                sql.AppendLine(" Where g.CodClientes in (" + codClientes + ")");
                if (validarDataValidade)
                    sql.AppendLine(" And CAST(ISNULL(g.ValidadeLimiteCredito, getdate()) as DATE) >= CAST(getdate() as DATE) ");
            }
            else if (ControlarLimiteCredito & ControlarLimiteCreditoCanal)
            {
                sql.AppendLine(" Select ");
                sql.AppendLine(" isnull(SUM((Case WHEN canal.Cod > 0 then isnull(canal.LimiteCredito,0) else isnull(cli.LimiteCredito,0) end)), 0) as LimiteCredito ");
                sql.AppendLine("  From TAB_Clientes cli ");
                sql.AppendLine("       Left Join TAB_Clientes canal on canal.Cod = cli.CodClientesCanal ");
                sql.AppendLine(" where cli.Cod = " + codClientes);
                if (validarDataValidade)
                    sql.AppendLine(" And CAST(ISNULL((CASE WHEN canal.Cod > 0 THEN canal.ValidadeLimiteCredito ELSE cli.ValidadeLimiteCredito END), getdate()) as DATE) >= CAST(getdate() as DATE) ");
            }
            else if (limiteCredito.Contains("."))
            {
                sql.AppendLine(" " + limiteCredito.Replace(",", ".") + " ");
            }
            else
            {
                sql.AppendLine(" Select isnull(Sum(cli.LimiteCredito),0) as LimiteCredito ");
                sql.AppendLine(" From TAB_Clientes cli ");
                sql.AppendLine(" Where cli.Cod = " + codClientes);
                if (validarDataValidade)
                    sql.AppendLine(" And CAST(ISNULL(ValidadeLimiteCredito, getdate()) as DATE) >= CAST(getdate() as DATE) ");
            }
            return sql.ToString();
        }
        /// <summary>
        /// Sums the original value of titles due up to data (by default yesterday) and paid on
        /// time. With a nonzero DiasToleranciaPontualidade, a title due on the 1st with tolerance 3
        /// counts if paid by the 4th. Only codClientes itself is counted, with no canal or group
        /// scope.
        /// </summary>
        public string SQLTotalTitulosVencidosPagosEmDia(string tipo, string codClientes, string data = "")
        {
            if (data.Equals(""))
                data = FormatHelper.Data(DateTime.Now.AddDays(-1), FormatHelper.FormatData.DB_DatabaseTime);
            int toleranciaPontualidade = _db.ConfGeral.DiasToleranciaPontualidade.Int();
            StringBuilder sql = new StringBuilder();
            sql.Append(" select isnull(SUM(tit.valor),0) as Valor ");
            sql.Append(" from TAB_FinanceiroTitulos tit ");
            sql.Append(" where tit.codClientes = " + codClientes);
            sql.Append(" and tit.tipo = '" + tipo + "'");
            sql.Append(" and tit.DataVencimento <= convert(datetime,'" + data + "',103) ");
            if (toleranciaPontualidade != 0)
                sql.Append(" and dateadd(day," + toleranciaPontualidade + ",tit.dataVencimento) >= tit.dataPagamento");
            else
            {
                // With zero tolerance, a title due on a weekend may be paid the following Monday.
                // Under SQL Server's default DATEFIRST of 7, DATEPART(DW) returns 1 for Sunday
                // (plus 1 day) and 7 for Saturday (plus 2 days).
                sql.Append(" AND tit.dataPagamento <= CASE WHEN ");
                sql.Append("    DATEPART(DW, tit.dataVencimento) = 1 THEN dateadd(DAY, 1, tit.dataVencimento) ");
                sql.Append(" ELSE CASE WHEN ");
                sql.Append("    DATEPART(DW, tit.dataVencimento) = 7 THEN dateadd(DAY, 2, tit.dataVencimento) ");
                sql.Append(" ELSE tit.dataVencimento END ");
                sql.Append(" END ");
            }
            sql.Append(" and tit.dataPagamento is not null ");
            return sql.ToString();
        }
        /// <summary>
        /// Sums the original value of every title due up to data, whether paid or not; isnull makes
        /// the result 0 when nothing matches.
        /// </summary>
        public string SqlTotalTitulosVencidos(string codClientes, string tipo, string data = "")
        {
            if (data.Equals(""))
                data = FormatHelper.Data(DateTime.Now.AddDays(-1), FormatHelper.FormatData.DB_DatabaseTime);
            StringBuilder sql = new StringBuilder();
            sql.AppendLine(" select isnull(SUM(tit.valor),0) as Valor ");
            sql.AppendLine(" from TAB_FinanceiroTitulos tit ");
            sql.AppendLine(" where tit.codClientes = " + codClientes);
            sql.AppendLine(" and tit.tipo = '" + tipo + "' ");
            sql.AppendLine(" and tit.DataVencimento <= convert(datetime,'" + data + "',103) ");
            return sql.ToString();
        }
        /// <summary>
        /// Sums what remains unpaid on titles due up to data. There is no isnull around SUM, so a
        /// customer without such titles gets NULL rather than 0.
        /// </summary>
        public string SqlTotalTitulosVencidosNaoPagos(string codClientes, string tipo, string data = "")
        {
            if (data.Equals(""))
                data = FormatHelper.Data(DateTime.Now.AddDays(-1), FormatHelper.FormatData.DB_DatabaseTime);
            StringBuilder sql = new StringBuilder();
            sql.AppendLine(" select SUM(isnull(tit.valor,0) - isnull(tit.valorpago,0)) as Valor ");
            sql.AppendLine(" from TAB_FinanceiroTitulos tit ");
            sql.AppendLine(" where tit.codClientes = " + codClientes);
            sql.AppendLine(" and tit.tipo = '" + tipo + "' ");
            sql.AppendLine(" and tit.DataVencimento <= convert(datetime,'" + data + "',103) ");
            return sql.ToString();
        }
        /// <summary>
        /// Returns a value-weighted average term over the customer's invoices in the period. Notes
        /// of 1000 at 30 days and 1000 at 60 days give 45. tipoPrazo "V" uses prazoMedio and any
        /// other value uses prazoMedioPagamento. With no rows the division yields NULL.
        /// </summary>
        public string SqlPrazoMedioNotas(string codClientes, string tipo, string tipoPrazo, string dataInicial = "", string dataFinal = "")
        {
            // The 12 is replaced whenever dataInicial is empty, and it is used only to derive that
            // start date, which is taken from ConfGeral months before now.
            int qtdMesesAnalise = 12;
            if (dataInicial.Equals(""))
            {
                qtdMesesAnalise = _db.ConfGeral.PeriodoAnaliseComprasVendasIndicadoresClientes.Int();
                dataInicial = FormatHelper.Data(DateTime.Now.AddMonths(-qtdMesesAnalise), FormatHelper.FormatData.DB_DatabaseTime);
            }

            if (dataFinal.Equals("")) dataFinal = FormatHelper.Data(DateTime.Now, FormatHelper.FormatData.DB_DatabaseTime);

            StringBuilder sql = new StringBuilder();

            if (tipoPrazo == "V")
                sql.AppendLine(" select (sum(vnp.valor * vnp.prazoMedio) / sum(vnp.valor)) as PrazoMedio ");
            else
                sql.AppendLine(" select (sum(vnp.valor * vnp.prazoMedioPagamento) / sum(vnp.valor)) as PrazoMedio ");

            sql.AppendLine(" from TAB_Notas nt ");
            sql.AppendLine(" INNER JOIN v_NotasPrazoMedio vnp on vnp.cod = nt.cod ");
            sql.AppendLine(" inner join TAB_NaturezaOperacao nat on nat.cod = nt.CodNaturezaOperacao ");

            sql.AppendLine(" where nt.codClientes = " + codClientes);

            // "P" selects purchase invoices (Tipo 0, goods or services acquired); any other value
            // selects sale invoices (Tipo 1, goods or services provided).
            if (tipo == "P")
            {
                sql.AppendLine(" and (nat.CompraMercadorias = 1 or nat.AquisicaoServicos = 1)");
                sql.AppendLine(" and nt.Tipo = 0 ");
            }
            else
            {
                sql.AppendLine(" and (nat.VendaMercadorias = 1 or nat.PrestacaoServicos = 1) ");
                sql.AppendLine(" and nt.Tipo = 1 ");
                // When the session CodigoCliente is 132, only companies with no
                // codEmpresasTransferencia are kept. For sales this filter is appended again
                // further down; the repeated condition gives the same result as a single one.
                if (_db.SessionUser.CodigoCliente == 132)
                    sql.AppendLine(" and nt.codEmpresas in (select cod from tab_empresas where isnull(codEmpresasTransferencia,0) = 0) ");
            }

            sql.AppendLine(" and nt.Situacao = 'N' ");
            // Both dates were filled in above when empty, so these tests only skip a value the
            // caller could not pass.
            if (dataInicial != "")
                sql.AppendLine(" and nt.DataEmissao >= CONVERT(datetime,'" + dataInicial + "',103) ");
            if (dataFinal != "")
                sql.AppendLine(" and nt.DataEmissao <= CONVERT(datetime,'" + dataFinal + "',103) ");
            if (_db.SessionUser.CodigoCliente == 132)
                sql.AppendLine(" and nt.codEmpresas in (select cod from tab_empresas where isnull(codEmpresasTransferencia,0) = 0) ");

            return sql.ToString();
        }
        /// <summary>
        /// Sums ValorContabil of the customer's invoices in the period. tipo 0 counts only goods
        /// purchases and any other value only goods sales, without the service flags used by
        /// SqlPrazoMedioNotas. Without isnull the result is NULL when nothing matches.
        /// </summary>
        public string SqlTotalNotasPeriodo(string codClientes, int tipo, string dataInicial = "", string dataFinal = "")
        {
            int qtdMesesAnalise = 12;
            if (dataInicial.Equals(""))
            {
                qtdMesesAnalise = _db.ConfGeral.PeriodoAnaliseComprasVendasIndicadoresClientes.Int();
                dataInicial = FormatHelper.Data(DateTime.Now.AddMonths(-qtdMesesAnalise), FormatHelper.FormatData.DB_DatabaseTime);
            }

            if (dataFinal.Equals("")) dataFinal = FormatHelper.Data(DateTime.Now, FormatHelper.FormatData.DB_DatabaseTime);

            StringBuilder sql = new StringBuilder();
            sql.AppendLine(" select sum(nt.ValorContabil) as Total ");
            sql.AppendLine(" from TAB_Notas nt ");
            sql.AppendLine(" inner join TAB_NaturezaOperacao nat on nat.cod = nt.CodNaturezaOperacao ");
            sql.AppendLine(" where nt.codClientes = " + codClientes);
            if (tipo == 0)
            {
                sql.AppendLine(" and nat.CompraMercadorias = 1 ");
                sql.AppendLine(" and nt.Tipo = 0 ");
            }
            else
            {
                sql.AppendLine(" and nat.VendaMercadorias = 1 ");
                sql.AppendLine(" and nt.Tipo = 1 ");
                if (_db.SessionUser.CodigoCliente == 132)
                    sql.AppendLine(" and nt.codEmpresas in (select cod from tab_empresas where isnull(codEmpresasTransferencia,0) = 0) ");
            }

            sql.AppendLine(" and nt.Situacao = 'N' ");
            if (dataInicial != "")
                sql.AppendLine(" and nt.DataEmissao >= CONVERT(datetime,'" + dataInicial + "',103) ");
            if (dataFinal != "")
                sql.AppendLine(" and nt.DataEmissao <= CONVERT(datetime,'" + dataFinal + "',103) ");
            if (_db.SessionUser.CodigoCliente == 132)
                sql.AppendLine(" and nt.codEmpresas in (select cod from tab_empresas where isnull(codEmpresasTransferencia,0) = 0) ");

            return sql.ToString();
        }


        /// <summary>
        /// Returns a scalar expression with the emission date of the customer's latest sale
        /// invoice. Natures returned by Permissao.QueryNaturezaOperacaoBloqueadas(false) are left
        /// out. When no sale matches, isnull converts '' to the date type, which SQL Server turns
        /// into 1900-01-01 rather than NULL.
        /// </summary>
        public string SqlDataUltimaVenda(List<int> codEmpresas, string codCliente)
        {
            StringBuilder sql = new StringBuilder();
            sql.AppendLine(" isnull((Select top 1 CONVERT(date, nts.DataEmissao, 103)  ");
            sql.AppendLine(" from TAB_Notas nts ");
            sql.AppendLine(" inner join TAB_NaturezaOperacao op on nts.codNaturezaOperacao = op.cod ");
            sql.AppendLine(" where nts.situacao = 'N' and op.VendaMercadorias = 1 ");
            var regra = new Usuario.Permissao(_db);
            List<int> naogerente = regra.QueryNaturezaOperacaoBloqueadas(false).ToList();
            if (naogerente.Count > 0)
            {
                sql.AppendLine("  and nts.CodNaturezaOperacao not in (" + string.Join(",", naogerente) + ")");
            }

            sql.AppendLine(" and nts.CodClientes = " + codCliente);
            //verifica se as empresas estao sendo passadas por parametro e agrupa na string para validar na query
            if (codEmpresas.Count > 0)
            {
                // A list such as [1, 3] becomes "1,3". An empty list instead excludes the
                // companies returned by regra.QueryEmpresas.
                sql.AppendLine(" and nts.codEmpresas in (" + String.Join(",", codEmpresas.ToArray()) + " ) ");
            }
            else
            {
                List<int> empresas = regra.QueryEmpresas().ToList();
                if (empresas.Count > 0)
                {
                    sql.AppendLine("  and nts.CodEmpresas not in  (" + string.Join(",", empresas) + ")");
                }
            }
            // Ordering by emission date descending with TOP 1 picks the most recent sale.
            sql.AppendLine(" Order By nts.dataEmissao desc),'') ");
            return sql.ToString();
        }
    }
}
