/*
 * Builds the control records for credit balances and withheld-amount balances in the
 * EFD-Contribuições apuração for the company _codEmpresasMatriz up to period _anoMes, with PIS and
 * COFINS handled as separate passes. Balances are read from _db and combined with the in-memory
 * lists tabEFDContribuicoesSaldosValoresRetidosFonte and tabEFDContribuicoesSaldosCreditos, whose
 * Cod values are used to skip stored rows already held in memory. Each balance becomes one record
 * object, created and filled by reflection through property names, and added to a collection on
 * _apuracao (_1100/_1500 for credits, _1300/_1700 for retentions).
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.Entity;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito
{
    public partial class GeraRegistroApuracao
    {

        /// <summary>
        /// Creates one record of type T and sets NAT_REC, VL_REC, COD_CTA, CST and an empty
        /// DESC_COMPL by property name, then appends it to the caller's list. T must have a
        /// parameterless constructor and all five properties; a missing property makes GetProperty
        /// return null and the SetValue call throws. Each argument must be convertible by
        /// Convert.ChangeType to that property's type.
        /// </summary>
        void GeraM410M810<T>(ref List<T> registros, string naturezaReceita, decimal valorReceita, int cst, string codigoConta)
        {
            T eFD = Activator.CreateInstance<T>();

            var pi = typeof(T).GetProperty("NAT_REC");
            pi.SetValue(eFD, Convert.ChangeType(naturezaReceita, pi.PropertyType));

            var pi1 = typeof(T).GetProperty("VL_REC");
            pi1.SetValue(eFD, Convert.ChangeType(valorReceita, pi1.PropertyType));

            var pi2 = typeof(T).GetProperty("COD_CTA");
            pi2.SetValue(eFD, Convert.ChangeType(codigoConta, pi2.PropertyType));

            var pi3 = typeof(T).GetProperty("DESC_COMPL");
            pi3.SetValue(eFD, Convert.ChangeType("", pi3.PropertyType));

            var pi4 = typeof(T).GetProperty("CST");
            pi4.SetValue(eFD, Convert.ChangeType(cst, pi4.PropertyType));

            registros.Add(eFD);

        }

        /// <summary>
        /// Emits one retention control record per withheld balance, first for PIS into
        /// _apuracao._1300 and then for COFINS into _apuracao._1700, each built from stored rows
        /// plus in-memory rows of that type.
        /// </summary>
        void GeraRegistrosControleValoresRetidos()
        {

            int mesAnoAnterior = RetornaMesAnoAnterior(_anoMes.ToString());

            //Códigos usados em períodos anteriores
            var codigosRetidosSaldosUsadosPeriodoAnterior = tabEFDContribuicoesSaldosValoresRetidosFonte.Select(x => x.Cod).ToList();
            // When _atualizarSaldos is set the exclusion list is emptied, so every stored row for
            // the company up to _anoMes is read, including rows whose Cod also appears in the
            // in-memory list.
            if (_atualizarSaldos)
            {
                codigosRetidosSaldosUsadosPeriodoAnterior.Clear();
            }


            // A single query loads both PIS and COFINS rows; they are split by Tipo in memory
            // afterwards, so the database is hit once for both passes.
            List<SaldosRetencoesAnteriores> retencoes = _db.TAB_EFDContribuicoesSaldosValoresRetidosFonte
                .Where(s =>
                     s.CodEmpresasMatriz == _codEmpresasMatriz
                     && s.AnoMes <= _anoMes
                     && !codigosRetidosSaldosUsadosPeriodoAnterior.Contains(s.Cod)
                ).Select(s => new SaldosRetencoesAnteriores() { Tipo = s.Tipo, AnoMes = s.AnoMes, IndicadorNaturezaRetencao = s.IndicadorNaturezaRetencao, ValorTotalRetencao = s.ValorTotalRetencao, ValorTotalRetencaoDeduzida = s.ValorRetencaoDeduzida, ValorSaldoRetencao = s.ValorSaldoRetencao }).ToList();

            //PIS
            List<SaldosRetencoesAnteriores> saldosRetencoesAnteriores = retencoes.Where(x => x.Tipo == TipoPISCOFINS.PIS).ToList();

            //soma valores retidos de pis e cofins
            saldosRetencoesAnteriores = saldosRetencoesAnteriores.Concat(tabEFDContribuicoesSaldosValoresRetidosFonte.Where(x => x.Tipo == TipoPISCOFINS.PIS).ToList()
                .Select(x => new SaldosRetencoesAnteriores()
                {
                    AnoMes = x.AnoMes,
                    IndicadorNaturezaRetencao = x.IndicadorNaturezaRetencao,
                    ValorTotalRetencao = x.ValorTotalRetencao,
                    ValorTotalRetencaoDeduzida = x.ValorRetencaoDeduzida,
                    ValorSaldoRetencao = x.ValorSaldoRetencao,
                }).ToList()).ToList();

            // Stored rows come first, followed by in-memory rows, so records are appended in that
            // order; the in-memory projection leaves Tipo unset, which is harmless because the
            // rows were already filtered by Tipo.
            if (saldosRetencoesAnteriores.Count > 0)
            {
                foreach (var c in saldosRetencoesAnteriores)
                {
                    //Controle de retenções

                    GeraRegistroControleRetencoes<MV_1300>(_apuracao._1300, c.AnoMes, c.IndicadorNaturezaRetencao, c.ValorTotalRetencao, c.ValorTotalRetencaoDeduzida, c.ValorSaldoRetencao);

                }
            }



            //cofins
            saldosRetencoesAnteriores = retencoes.Where(x => x.Tipo == TipoPISCOFINS.COFINS).ToList();
            //soma valores retidos de pis e cofins
            saldosRetencoesAnteriores = saldosRetencoesAnteriores.Concat(tabEFDContribuicoesSaldosValoresRetidosFonte.Where(x => x.Tipo == TipoPISCOFINS.COFINS).ToList()
                .Select(x => new SaldosRetencoesAnteriores()
                {
                    AnoMes = x.AnoMes,
                    IndicadorNaturezaRetencao = x.IndicadorNaturezaRetencao,
                    ValorTotalRetencao = x.ValorTotalRetencao,
                    ValorTotalRetencaoDeduzida = x.ValorRetencaoDeduzida,
                    ValorSaldoRetencao = x.ValorSaldoRetencao,
                }).ToList()).ToList();

            if (saldosRetencoesAnteriores.Count > 0)
            {
                foreach (var c in saldosRetencoesAnteriores)
                {
                    //Controle de retenções

                    GeraRegistroControleRetencoes<MV_1700>(_apuracao._1700, c.AnoMes, c.IndicadorNaturezaRetencao, c.ValorTotalRetencao, c.ValorTotalRetencaoDeduzida, c.ValorSaldoRetencao);

                }
            }



        }

        /// <summary>
        /// Emits one credit control record per stored credit with an open balance, PIS into
        /// _apuracao._1100 and COFINS into _apuracao._1500. Only database rows are read; the
        /// in-memory list supplies only the codes to exclude.
        /// </summary>
        void GeraRegistrosControleCreditos()
        {
            List<int> codigosCreditosSaldosUsadosPeriodoAnterior;

            //Códigos usados em períodos anteriores
            codigosCreditosSaldosUsadosPeriodoAnterior = tabEFDContribuicoesSaldosCreditos.Select(x => x.Cod).ToList();



            // The DbSet is kept so the PIS and COFINS passes each run their own query against it.
            DbSet<TAB_EFDContribuicoesSaldosCreditos> saldosCreditos = _db.TAB_EFDContribuicoesSaldosCreditos;

            //PIS
            List<SaldosCreditosAnteriores> saldosCreditosAnteriores = saldosCreditos
                .Where(pis => pis.CodEmpresasMatriz == _codEmpresasMatriz
                && pis.AnoMes <= _anoMes
                && pis.Tipo == TipoPISCOFINS.PIS
                && (pis.ValorCredito - pis.ValorCreditoUsado) > 0
                && !codigosCreditosSaldosUsadosPeriodoAnterior.Contains(pis.Cod))
                .Select(pis => new SaldosCreditosAnteriores()
                {
                    AnoMes = pis.AnoMes,
                    CodigoCredito = pis.CodigoCredito,
                    ValorCredito = pis.ValorCredito,
                    ValorCreditoUsado = pis.ValorCreditoUsado,
                    ValorUsado = pis.ValorUsado,
                }).ToList()
                .OrderBy(x => x.AnoMes)
                .ThenBy(x => x.CodigoCredito).ToList();

            // The PIS list is sorted by AnoMes and then CodigoCredito after loading, so its
            // records follow that order; the COFINS list keeps the order the query returns.
            if (saldosCreditosAnteriores.Count > 0)
            {


                foreach (var c in saldosCreditosAnteriores)
                {
                    // Worked example: ValorCredito 1000, ValorCreditoUsado 600, ValorUsado 200
                    // gives resultado 1000, saldoAnteriorUsado 400 (used before this run),
                    // saldoUsado 200 and saldoFinal 400. Nulls count as zero here, though the
                    // query's filter has already dropped rows where ValorCredito minus
                    // ValorCreditoUsado is null or not positive.
                    var resultado = c.ValorCredito.GetValueOrDefault();

                    var saldoAnteriorUsado = c.ValorCreditoUsado.GetValueOrDefault() - c.ValorUsado.GetValueOrDefault();

                    var saldoUsado = c.ValorUsado.GetValueOrDefault();

                    var saldoFinal = resultado - saldoAnteriorUsado - saldoUsado;

                    // A credit whose ValorCredito is zero or null produces no record.
                    if (resultado > 0)
                    {
                        //Controle de créditos
                        GeraRegistroControleCreditos<MV_1100>(_apuracao._1100, c.AnoMes, c.CodigoCredito, resultado, saldoAnteriorUsado, saldoUsado, saldoFinal);
                    }

                }
            }


            //COFINS
            saldosCreditosAnteriores = saldosCreditos
                .Where(cof => cof.CodEmpresasMatriz == _codEmpresasMatriz
                && cof.AnoMes <= _anoMes
                && cof.Tipo == TipoPISCOFINS.COFINS
                && (cof.ValorCredito - cof.ValorCreditoUsado) > 0
                && !codigosCreditosSaldosUsadosPeriodoAnterior.Contains(cof.Cod))
                .Select(cof => new SaldosCreditosAnteriores()
                {
                    AnoMes = cof.AnoMes,
                    CodigoCredito = cof.CodigoCredito,
                    ValorCredito = cof.ValorCredito,
                    ValorCreditoUsado = cof.ValorCreditoUsado,
                    ValorUsado = cof.ValorUsado,
                }).ToList();

            if (saldosCreditosAnteriores.Count > 0)
            {

                // Same arithmetic as the PIS pass: credit total, amount used before, amount used
                // now and remaining balance.
                foreach (var c in saldosCreditosAnteriores)
                {
                    var resultado = c.ValorCredito.GetValueOrDefault();

                    var saldoAnteriorUsado = c.ValorCreditoUsado.GetValueOrDefault() - c.ValorUsado.GetValueOrDefault();

                    var saldoUsado = c.ValorUsado.GetValueOrDefault();

                    var saldoFinal = resultado - saldoAnteriorUsado - saldoUsado;

                    if (resultado > 0)
                    {
                        //Controle de créditos
                        GeraRegistroControleCreditos<MV_1500>(_apuracao._1500, c.AnoMes, c.CodigoCredito, resultado, saldoAnteriorUsado, saldoUsado, saldoFinal);
                    }

                }
            }
        }

        /// <summary>
        /// Fills one credit control record of type T by reflection and appends it to the given
        /// list; saldoAnterior is the credit total and feeds both VL_CRED_APU and VL_TOT_CRED_APU.
        /// </summary>
        void GeraRegistroControleCreditos<T>(List<T> registros, int anoMes, int codigoCredito,
            decimal saldoAnterior, decimal saldoAnteriorUsado, decimal saldoUsado, decimal saldoFinal)
        {
            T eFD = Activator.CreateInstance<T>();

            // Reorders a yyyyMM period into MMyyyy, e.g. 202403 becomes "032024"; an anoMes with
            // fewer than six digits makes Substring throw.
            string perApColCred = $"{anoMes.ToString().Substring(4, 2)}{anoMes.ToString().Substring(0, 4)}";

            var pi = typeof(T).GetProperty("PER_APU_CRED");
            pi.SetValue(eFD, Convert.ChangeType(perApColCred, pi.PropertyType));

            var pi1 = typeof(T).GetProperty("COD_CRED");
            pi1.SetValue(eFD, Convert.ChangeType(codigoCredito, pi1.PropertyType));

            var pi2 = typeof(T).GetProperty("VL_CRED_APU");
            pi2.SetValue(eFD, Convert.ChangeType(saldoAnterior, pi2.PropertyType));

            var pi3 = typeof(T).GetProperty("VL_TOT_CRED_APU");
            pi3.SetValue(eFD, Convert.ChangeType(saldoAnterior, pi3.PropertyType));

            var pi4 = typeof(T).GetProperty("VL_CRED_DESC_PA_ANT");
            pi4.SetValue(eFD, Convert.ChangeType(saldoAnteriorUsado, pi4.PropertyType));

            var pi5 = typeof(T).GetProperty("SD_CRED_DISP_EFD");
            // Available balance is the total minus what earlier periods used, e.g. 1000 - 400 =
            // 600.
            pi5.SetValue(eFD, Convert.ChangeType(saldoAnterior - saldoAnteriorUsado, pi5.PropertyType));

            var pi6 = typeof(T).GetProperty("VL_CRED_DESC_EFD");
            // A credit from an earlier period reports saldoUsado as deducted here; a credit from
            // the current period _anoMes reports zero.
            if (anoMes != _anoMes)
                pi6.SetValue(eFD, Convert.ChangeType(saldoUsado, pi6.PropertyType));
            else
                pi6.SetValue(eFD, Convert.ChangeType(0, pi6.PropertyType));

            // SLD_CRED_FIM takes saldoFinal as computed by the caller, e.g. 1000 - 400 - 200 =
            // 400, regardless of which branch set VL_CRED_DESC_EFD.
            var pi7 = typeof(T).GetProperty("SLD_CRED_FIM");
            pi7.SetValue(eFD, Convert.ChangeType(saldoFinal, pi7.PropertyType));

            registros.Add(eFD);
        }

    }
}
