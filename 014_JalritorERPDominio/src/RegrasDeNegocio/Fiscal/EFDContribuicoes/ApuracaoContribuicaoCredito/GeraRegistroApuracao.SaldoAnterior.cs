/*
 * Applies positive credit balances saved for earlier months of the same matrix company and tax
 * type against the contribution due for the current period, and returns how much credit was used.
 * The amount due is first split by each non-cumulative revenue group's share of total gross
 * revenue. Each part is paid, oldest month first, from credits whose code starts with 1, 2 or 3
 * respectively. Anything still unpaid is split across the three code groups in proportion to the
 * balances they still hold, after refreshing balances from tracked rows with pending changes, and
 * is paid in a second pass. Each use is passed to AtualizaSaldosCreditos.AtualizaValorCreditoEFD
 * and its result added to tabEFDContribuicoesSaldosCreditos, with the company, period and context
 * read from the class's fields.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito
{
    public partial class GeraRegistroApuracao
    {
        /// <summary>
        /// Returns the credit consumed across both passes. It returns 0 when _utilizarSaldoAnterior
        /// is false or valorContribuicaoPagar is not positive, because then no credit is read or
        /// touched.
        /// </summary>
        private decimal RetornaSaldoAnterior(decimal valorContribuicaoPagar, decimal valorCredito, TipoPISCOFINS piscofins)
        {
            // Running result, filled after the first pass and increased after the second.
            decimal valorCreditoTotalUtilizado = 0;

            if (_utilizarSaldoAnterior)
            {
                // Gross revenue of the three groups. A group with revenue of 0 or less gets no
                // share of the amount due, so credits whose code starts with its digit (1, 2 or 3)
                // are skipped in the first pass.
                var rbTMI = _apuracao.ReceitaBrutaNaoCumulativaTributadaMercadoInterno;
                var rbNTMI = _apuracao.ReceitaBrutaNaoCumulativaNaoTributadaMercadoInterno;
                var rbE = _apuracao.ReceitaBrutaNaoCumulativaExportacao;

                // Accumulators of credit consumed so far for codes starting with 1, 2 and 3
                // respectively. The second pass resets and reuses them.
                decimal valorPisCreditoUtilizadoPerTipo = 0;
                decimal valorCofinsCreditoUtilizadoPerTipo = 0;
                decimal valorIpiCreditoUtilizadoPerTipo = 0;

                // Each group's share of rbtotal as a percentage, rounded by ConversorHelper.Round
                // with 3 as the places argument.
                decimal percentPisCreditoUtilizadoPerTipo = 0;
                decimal percentCofinsCreditoUtilizadoPerTipo = 0;
                decimal percentIpiCreditoUtilizadoPerTipo = 0;

                // pispagarmi, pispagarnmi and pispagare receive the part of valorContribuicaoPagar
                // that belongs to the first, second and third revenue group. These are the
                // first-pass targets.
                decimal pispagarmi = 0;

                decimal pispagarnmi = 0;

                decimal pispagare = 0;

                var rbtotal = _apuracao.ReceitaBrutaTotal;
                // rbtotal must be nonzero whenever any group revenue is positive, because decimal
                // division by zero throws DivideByZeroException. Example: revenues of 600, 300 and
                // 100 out of a total of 1000 give 60, 30 and 10 percent, so an amount due of 250
                // splits into 150, 75 and 25.
                if (rbTMI > 0)
                {
                    percentPisCreditoUtilizadoPerTipo = ConversorHelper.Round(rbTMI * 100 / rbtotal, 3);
                    pispagarmi = ConversorHelper.Round(valorContribuicaoPagar * percentPisCreditoUtilizadoPerTipo / 100, 2);
                }
                if (rbNTMI > 0)
                {
                    percentCofinsCreditoUtilizadoPerTipo = ConversorHelper.Round(rbNTMI * 100 / rbtotal, 3);
                    pispagarnmi = ConversorHelper.Round(valorContribuicaoPagar * percentCofinsCreditoUtilizadoPerTipo / 100, 2);
                }
                if (rbE > 0)
                {
                    percentIpiCreditoUtilizadoPerTipo = ConversorHelper.Round(rbE * 100 / rbtotal, 3);
                    pispagare = ConversorHelper.Round(valorContribuicaoPagar * percentIpiCreditoUtilizadoPerTipo / 100, 2);
                }


                // Stays empty when nothing is due, so neither pass records anything.
                var listCreditosAnteriores = new List<MV_CreditosAnteriores>();


                if (valorContribuicaoPagar > 0)
                {
                    // Projects only open balances (credit minus amount used) from months before
                    // _anoMes for this company and tax type. Sorting by AnoMes, then
                    // CodigoCredito, makes consumption take the oldest credit first. The list
                    // holds the balances as read at query time and does not follow later changes.
                    listCreditosAnteriores = _db.TAB_EFDContribuicoesSaldosCreditos
                    .Where(ca => ca.CodEmpresasMatriz == _codEmpresasMatriz
                    && ca.AnoMes < _anoMes
                    && ca.Tipo == piscofins

                    && (ca.ValorCredito - ca.ValorCreditoUsado) > (decimal?)0)
                    .Select(ca => new MV_CreditosAnteriores
                    {
                        Codigo = ca.Cod,
                        CodigoCredito = ca.CodigoCredito,
                        AnoMes = ca.AnoMes,
                        ValorCredito = (ca.ValorCredito - ca.ValorCreditoUsado)
                    })
                    .OrderBy(x => x.AnoMes).ThenBy(x => x.CodigoCredito)
                    .ToList();


                    // First pass. A credit can serve only the group that matches the first
                    // character of its code; codes starting with any other character are skipped.
                    foreach (var item in listCreditosAnteriores)
                    {
                        var anoMes = item.AnoMes;

                        decimal valorCreditoUtilizado = 0;


                        // Uses the first character of the code's text. A group whose target is 0,
                        // because it had no revenue, is skipped entirely.
                        if (TextoHelper.Substring(item.CodigoCredito.ToString(), 0, 1).Equals("1") && pispagarmi > 0)
                        {
                            valorCreditoUtilizado = 0;

                            // The nested branches cap consumption at the lesser of the item's
                            // balance and what the group still needs (target minus accumulator);
                            // both inner branches reach that same amount. Example: with a target
                            // of 150 and credits of 100 and then 80, the loop consumes 100, then
                            // 50, and leaves 30 of the second credit open.
                            if (valorPisCreditoUtilizadoPerTipo < pispagarmi)
                            {
                                if (item.ValorCredito > 0)
                                {
                                    if (item.ValorCredito > pispagarmi)
                                    {
                                        valorCreditoUtilizado = (decimal)(pispagarmi - valorPisCreditoUtilizadoPerTipo);
                                        valorPisCreditoUtilizadoPerTipo += valorCreditoUtilizado;
                                    }
                                    else
                                    {
                                        if (item.ValorCredito > (decimal)(pispagarmi - valorPisCreditoUtilizadoPerTipo))
                                        {
                                            valorCreditoUtilizado = (decimal)(pispagarmi - valorPisCreditoUtilizadoPerTipo);
                                        }
                                        else
                                        {
                                            valorCreditoUtilizado = (decimal)(item.ValorCredito);
                                        }
                                        valorPisCreditoUtilizadoPerTipo += valorCreditoUtilizado;
                                    }
                                }
                            }

                            // Only a positive use is recorded. The fourth argument is false in
                            // this pass and true in the second pass.
                            if (valorCreditoUtilizado > 0)
                            {
                                tabEFDContribuicoesSaldosCreditos.Add(new AtualizaSaldosCreditos(_db).AtualizaValorCreditoEFD(item.Codigo, valorCreditoUtilizado, false, false));
                            }
                        }

                        // Same capping for codes starting with 2, against pispagarnmi and its own
                        // accumulator.
                        if (TextoHelper.Substring(item.CodigoCredito.ToString(), 0, 1).Equals("2") && pispagarnmi > 0)
                        {
                            valorCreditoUtilizado = 0;

                            if (valorCofinsCreditoUtilizadoPerTipo < pispagarnmi)
                            {
                                if (item.ValorCredito > 0)
                                {
                                    if (item.ValorCredito > pispagarnmi)
                                    {
                                        valorCreditoUtilizado = (decimal)(pispagarnmi - valorCofinsCreditoUtilizadoPerTipo);
                                        valorCofinsCreditoUtilizadoPerTipo += valorCreditoUtilizado;
                                    }
                                    else
                                    {
                                        if (item.ValorCredito > (decimal)(pispagarnmi - valorCofinsCreditoUtilizadoPerTipo))
                                        {
                                            valorCreditoUtilizado = (decimal)(pispagarnmi - valorCofinsCreditoUtilizadoPerTipo);
                                        }
                                        else
                                        {
                                            valorCreditoUtilizado = (decimal)(item.ValorCredito);
                                        }
                                        valorCofinsCreditoUtilizadoPerTipo += valorCreditoUtilizado;
                                    }
                                }
                            }
                            if (valorCreditoUtilizado > 0)
                            {
                                tabEFDContribuicoesSaldosCreditos.Add(new AtualizaSaldosCreditos(_db).AtualizaValorCreditoEFD(item.Codigo, valorCreditoUtilizado, false, false));
                            }
                        }

                        // Same capping for codes starting with 3, against pispagare.
                        if (TextoHelper.Substring(item.CodigoCredito.ToString(), 0, 1).Equals("3") && pispagare > 0)
                        {
                            valorCreditoUtilizado = 0;

                            if (valorIpiCreditoUtilizadoPerTipo < pispagare)
                            {
                                if (item.ValorCredito > 0)
                                {
                                    if (item.ValorCredito > pispagare)
                                    {
                                        valorCreditoUtilizado = (decimal)(pispagare - valorIpiCreditoUtilizadoPerTipo);
                                        valorIpiCreditoUtilizadoPerTipo += valorCreditoUtilizado;
                                    }
                                    else
                                    {
                                        if (item.ValorCredito > (decimal)(pispagare - valorIpiCreditoUtilizadoPerTipo))
                                        {
                                            valorCreditoUtilizado = (decimal)(pispagare - valorIpiCreditoUtilizadoPerTipo);
                                        }
                                        else
                                        {
                                            valorCreditoUtilizado = (decimal)(item.ValorCredito);
                                        }
                                        valorIpiCreditoUtilizadoPerTipo += valorCreditoUtilizado;
                                    }
                                }
                            }

                            if (valorCreditoUtilizado > 0)
                            {
                                tabEFDContribuicoesSaldosCreditos.Add(new AtualizaSaldosCreditos(_db).AtualizaValorCreditoEFD(item.Codigo, valorCreditoUtilizado, false, false));
                            }
                        }
                    }


                    // Total consumed in the first pass. What remains was not covered, either
                    // because a group ran out of credit or because the three revenue shares do not
                    // add up to the whole amount due, for example when rbtotal holds revenue
                    // outside the three groups.
                    valorCreditoTotalUtilizado = (valorPisCreditoUtilizadoPerTipo + valorCofinsCreditoUtilizadoPerTipo + valorIpiCreditoUtilizadoPerTipo);
                    decimal valorRestante = valorContribuicaoPagar - (valorPisCreditoUtilizadoPerTipo + valorCofinsCreditoUtilizadoPerTipo + valorIpiCreditoUtilizadoPerTipo);

                    // The second pass runs only while something is still due. A remainder of zero
                    // or less skips it.
                    if (valorRestante > 0)
                    {


                        // Gathers every tracked TAB_EFDContribuicoesSaldosCreditos entity whose
                        // state is not Unchanged, which means added, modified or deleted entries
                        // waiting for a save.
                        var filtroSaveEFD = _db.ChangeTracker.Entries()
                            .Where(e => e.State != System.Data.Entity.EntityState.Unchanged)
                            .Select(e => e.Entity as TAB_EFDContribuicoesSaldosCreditos)
                            .Where(entity => entity != null)
                            .ToList();
                        // Keeps only the pending rows that pass the same company, earlier-month
                        // and type filter as the query.
                        var filtroSaveEFD2 = filtroSaveEFD.Where(x => x.CodEmpresasMatriz == _codEmpresasMatriz
                            && x.AnoMes < _anoMes
                            && x.Tipo == piscofins).ToList();

                        var codigosExcluir = filtroSaveEFD2.Select(y => y.Cod).ToList();

                        // Drops the snapshot entries that have a pending row, then appends those
                        // rows with their in-memory open balance. The second pass therefore works
                        // from balances as they stand in the context, including pending rows the
                        // query never returned. Pending rows with no open balance left are not
                        // added back.
                        listCreditosAnteriores = listCreditosAnteriores.Where(x => !codigosExcluir.Contains(x.Codigo)).ToList();

                        listCreditosAnteriores.AddRange(filtroSaveEFD2.Where(x => (x.ValorCredito - x.ValorCreditoUsado) > 0).Select(x => new MV_CreditosAnteriores
                        {
                            Codigo = x.Cod,
                            CodigoCredito = x.CodigoCredito,
                            AnoMes = x.AnoMes,
                            ValorCredito = x.ValorCredito - x.ValorCreditoUsado
                        }).ToList());



                        // Open balance per code group, matched by leading character, after the
                        // refresh.
                        decimal valorPisCreditoUtilizado = (decimal)listCreditosAnteriores.Where(x => x.CodigoCredito.ToString().StartsWith("1")).Sum(x => x.ValorCredito);
                        decimal valorCofinsCreditoUtilizado = (decimal)listCreditosAnteriores.Where(x => x.CodigoCredito.ToString().StartsWith("2")).Sum(x => x.ValorCredito);
                        decimal valorIpiCreditoUtilizado = (decimal)listCreditosAnteriores.Where(x => x.CodigoCredito.ToString().StartsWith("3")).Sum(x => x.ValorCredito);

                        // Total open credit across the three groups, used as the denominator of
                        // the proportional split.
                        decimal totalporidentificador = (valorPisCreditoUtilizado + valorCofinsCreditoUtilizado + valorIpiCreditoUtilizado);

                        if (totalporidentificador > 0)
                        {
                            // Splits the remainder in proportion to each group's open balance,
                            // without rounding. Example: a remainder of 30 with balances of 60, 30
                            // and 10 gives targets of 18, 9 and 3. If the remainder is larger than
                            // all balances together, each target exceeds its group's balance and
                            // the loop below consumes that whole balance.
                            valorPisCreditoUtilizado = ((valorRestante) * ((valorPisCreditoUtilizado * 100) / totalporidentificador) / 100);
                            valorCofinsCreditoUtilizado = ((valorRestante) * ((valorCofinsCreditoUtilizado * 100) / totalporidentificador) / 100);
                            valorIpiCreditoUtilizado = ((valorRestante) * ((valorIpiCreditoUtilizado * 100) / totalporidentificador) / 100);
                        }
                        else
                        {
                            // With no open credit anywhere, the targets are zero and the loop
                            // below records nothing.
                            valorPisCreditoUtilizado = 0;
                            valorCofinsCreditoUtilizado = 0;
                            valorIpiCreditoUtilizado = 0;
                        }


                        // Reset so the accumulators count only second-pass consumption; the
                        // first-pass amounts are already in valorCreditoTotalUtilizado.
                        valorPisCreditoUtilizadoPerTipo = 0;
                        valorCofinsCreditoUtilizadoPerTipo = 0;
                        valorIpiCreditoUtilizadoPerTipo = 0;

                        // Sorted again because the pending rows were appended at the end. Routing
                        // by leading character and the capping work as in the first pass, but now
                        // against the proportional targets.
                        foreach (var item in listCreditosAnteriores.OrderBy(x => x.AnoMes).ThenBy(x => x.CodigoCredito))
                        {
                            var anoMes = item.AnoMes;

                            decimal valorCreditoUtilizado = 0;


                            // Codes starting with 1 draw against the proportional target for that
                            // group.
                            if (TextoHelper.Substring(item.CodigoCredito.ToString(), 0, 1).Equals("1") && valorPisCreditoUtilizado > 0)
                            {
                                valorCreditoUtilizado = 0;

                                // Same lesser-of-balance-and-need cap as the first pass. Example:
                                // a target of 18 with balances of 10 and 15 consumes 10, then 8.
                                if (valorPisCreditoUtilizadoPerTipo < valorPisCreditoUtilizado)
                                {
                                    if (item.ValorCredito > 0)
                                    {
                                        if (item.ValorCredito > valorPisCreditoUtilizado)
                                        {
                                            valorCreditoUtilizado = (decimal)(valorPisCreditoUtilizado - valorPisCreditoUtilizadoPerTipo);
                                            valorPisCreditoUtilizadoPerTipo += valorCreditoUtilizado;
                                        }
                                        else
                                        {
                                            if (item.ValorCredito > (decimal)(valorPisCreditoUtilizado - valorPisCreditoUtilizadoPerTipo))
                                            {
                                                valorCreditoUtilizado = (decimal)(valorPisCreditoUtilizado - valorPisCreditoUtilizadoPerTipo);
                                            }
                                            else
                                            {
                                                valorCreditoUtilizado = (decimal)(item.ValorCredito);
                                            }
                                            valorPisCreditoUtilizadoPerTipo += valorCreditoUtilizado;
                                        }
                                    }
                                }

                                if (valorCreditoUtilizado > 0)
                                {
                                    // Second-pass uses pass true as the fourth argument.
                                    tabEFDContribuicoesSaldosCreditos.Add(new AtualizaSaldosCreditos(_db).AtualizaValorCreditoEFD(item.Codigo, valorCreditoUtilizado, false, true));
                                }
                            }

                            // Same capping for codes starting with 2, against their proportional
                            // target.
                            if (TextoHelper.Substring(item.CodigoCredito.ToString(), 0, 1).Equals("2") && valorCofinsCreditoUtilizado > 0)
                            {
                                valorCreditoUtilizado = 0;

                                if (valorCofinsCreditoUtilizadoPerTipo < valorCofinsCreditoUtilizado)
                                {
                                    if (item.ValorCredito > 0)
                                    {
                                        if (item.ValorCredito > valorCofinsCreditoUtilizado)
                                        {
                                            valorCreditoUtilizado = (decimal)(valorCofinsCreditoUtilizado - valorCofinsCreditoUtilizadoPerTipo);
                                            valorCofinsCreditoUtilizadoPerTipo += valorCreditoUtilizado;
                                        }
                                        else
                                        {
                                            if (item.ValorCredito > (decimal)(valorCofinsCreditoUtilizado - valorCofinsCreditoUtilizadoPerTipo))
                                            {
                                                valorCreditoUtilizado = (decimal)(valorCofinsCreditoUtilizado - valorCofinsCreditoUtilizadoPerTipo);
                                            }
                                            else
                                            {
                                                valorCreditoUtilizado = (decimal)(item.ValorCredito);
                                            }
                                            valorCofinsCreditoUtilizadoPerTipo += valorCreditoUtilizado;
                                        }
                                    }
                                }

                                if (valorCreditoUtilizado > 0)
                                {
                                    tabEFDContribuicoesSaldosCreditos.Add(new AtualizaSaldosCreditos(_db).AtualizaValorCreditoEFD(item.Codigo, valorCreditoUtilizado, false, true));
                                }
                            }

                            // Same capping for codes starting with 3, against their proportional
                            // target.
                            if (TextoHelper.Substring(item.CodigoCredito.ToString(), 0, 1).Equals("3") && valorIpiCreditoUtilizado > 0)
                            {
                                valorCreditoUtilizado = 0;

                                if (valorIpiCreditoUtilizadoPerTipo < valorIpiCreditoUtilizado)
                                {
                                    if (item.ValorCredito > 0)
                                    {
                                        if (item.ValorCredito > valorIpiCreditoUtilizado)
                                        {
                                            valorCreditoUtilizado = (decimal)(valorIpiCreditoUtilizado - valorIpiCreditoUtilizadoPerTipo);
                                            valorIpiCreditoUtilizadoPerTipo += valorCreditoUtilizado;
                                        }
                                        else
                                        {
                                            if (item.ValorCredito > (decimal)(valorIpiCreditoUtilizado - valorIpiCreditoUtilizadoPerTipo))
                                            {
                                                valorCreditoUtilizado = (decimal)(valorIpiCreditoUtilizado - valorIpiCreditoUtilizadoPerTipo);
                                            }
                                            else
                                            {
                                                valorCreditoUtilizado = (decimal)(item.ValorCredito);
                                            }
                                            valorIpiCreditoUtilizadoPerTipo += valorCreditoUtilizado;
                                        }
                                    }
                                }


                                if (valorCreditoUtilizado > 0)
                                {
                                    tabEFDContribuicoesSaldosCreditos.Add(new AtualizaSaldosCreditos(_db).AtualizaValorCreditoEFD(item.Codigo, valorCreditoUtilizado, false, true));
                                }
                            }
                        }

                        // Adds second-pass consumption to the first-pass total.
                        valorCreditoTotalUtilizado += (valorPisCreditoUtilizadoPerTipo + valorCofinsCreditoUtilizadoPerTipo + valorIpiCreditoUtilizadoPerTipo);
                    }
                }
            }
            // Zero when the flag is off, nothing was due, or no open credit matched.
            return valorCreditoTotalUtilizado;
        }

    }
}
