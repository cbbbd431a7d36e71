/*
 * Builds the COFINS credit summary rows (M500) and their adjustment rows (M510) from the detail
 * rows (M505) and returns the total net credit. GeraRegistroM500 groups the M505 rows by credit
 * code and rate, computes each group's credit, and attaches that code's stored adjustments through
 * GeraRegistroM510. Codes that have adjustments but no M505 rows still get an M500 row holding
 * only their adjustments. GravaRegistroM505 adds the detail rows that this grouping reads.
 * ApagaSaldoCreditoMesApuracao clears the credit balances of a month inside one database
 * transaction.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito
{
    public partial class GeraRegistroApuracao
    {
        /// <summary>
        /// Appends to registroM500 and registroM510, which are shared with the caller, and returns
        /// the sum of every VL_CRED_DISP it wrote.
        /// </summary>
        private decimal GeraRegistroM500(ref List<MV_M500> registroM500, List<MV_M505> registroM505, ref List<MV_M510> registroM510)
        {
            decimal totalCreditos = 0;

            // somatorio dos creditos da tab_M505
            var M505Agrupado = (from m505 in registroM505
                                group m505 by new { m505.COD_CRED, m505.ALIQ_COFINS } into g
                                select new
                                {
                                    g.Key.COD_CRED,
                                    g.Key.ALIQ_COFINS,
                                    VL_BC_COFINS = g.Sum(x => x.VL_BC_COFINS)
                                })
                        .Select(g => new
                        {
                            CodigoCredito = g.COD_CRED,
                            Aliquota = g.ALIQ_COFINS,
                            BaseCalculo = g.VL_BC_COFINS
                        })
                        .ToList();

            // A code appears once for each of its rates; it is used only in the Contains test that
            // finds adjustments without M505 rows.
            var codigosCreditos = M505Agrupado.Select(x => x.CodigoCredito).ToList();

            // Loads the COFINS adjustments of this company and month once; both loops filter this
            // list in memory.
            var ajustes = _db.TAB_EFDContribuicoesM110M510.Where(a => a.CodEmpresasMatriz == _codEmpresasMatriz && a.AnoMes == _anoMes && a.Tipo == TipoPISCOFINS.COFINS).ToList();

            decimal valorCredito = 0;

            foreach (var valor in M505Agrupado)
            {
                var codigoCredito = valor.CodigoCredito;
                // True only for the first entry of a code in list order. If code 101 has rates 7.6
                // and 3.0, only the 7.6 entry receives the adjustments.
                var primeiraAliquota = ReferenceEquals(M505Agrupado.First(x => x.CodigoCredito == codigoCredito), valor);

                valorCredito = 0;

                // A zero or negative base leaves the credit at 0. Worked example: base 1000 at 7.6
                // gives round(1000 × 7.6 / 100, 2) = 76.00.
                if (valor.BaseCalculo > 0)
                {
                    valorCredito = Evvavex.Util.ConversorHelper.Round(valor.BaseCalculo * valor.Aliquota / 100, 2);
                }

                //adiciona ajuste model
                var ajustesAcrescimoReducao = ajustes.Where(a => a.CodigoCredito == valor.CodigoCredito && a.IndicadorAjuste == IndicadorAjusteEFDContribuicoes.Reducao).ToList();
                // Reduction rows are appended before increase rows, so M510 keeps that order for
                // each code.
                if (primeiraAliquota) GeraRegistroM510(ref registroM510, ajustesAcrescimoReducao);

                var ajustesAcrescimo = ajustes.Where(a => a.CodigoCredito == valor.CodigoCredito && a.IndicadorAjuste == IndicadorAjusteEFDContribuicoes.Acrescimo).ToList();
                if (primeiraAliquota) GeraRegistroM510(ref registroM510, ajustesAcrescimo);

                // The adjustments of a code go to the line of its first rate only; the totals are
                // read back from registroM510, where each of them stands once.
                var totalReducao = !primeiraAliquota ? 0 : registroM510.Where(a => a.CodigoCredito == valor.CodigoCredito && a.IND_AJ == IndicadorAjusteEFDContribuicoes.Reducao).Sum(x => x.VL_AJ);
                var totalAcrescimo = !primeiraAliquota ? 0 : registroM510.Where(a => a.CodigoCredito == valor.CodigoCredito && a.IND_AJ == IndicadorAjusteEFDContribuicoes.Acrescimo).Sum(x => x.VL_AJ);

                // Worked example: a credit of 76.00 with increases of 10 and reductions of 5 gives
                // 81.00. That value is both the available credit and the credit discounted in this
                // period.
                var valorLiquido = valorCredito + totalAcrescimo - totalReducao;

                registroM500.Add(new MV_M500
                {
                    COD_CRED = valor.CodigoCredito,
                    ALIQ = valor.Aliquota,
                    VL_CRED = valorCredito,
                    VL_BC = valor.BaseCalculo,
                    IND_CRED_ORI = 0, // 0 - Credito Basico, 1 - Credito Presumido
                    VL_AJUS_ACRES = totalAcrescimo,
                    VL_AJUS_REDUC = totalReducao,
                    VL_CRED_DIF = 0,
                    IND_DESC_CRED = 0, // 0: Desconto efetuado no proprio periodo. 1: Desconto efetuado em periodo posterior
                    VL_CRED_DISP = valorLiquido,
                    VL_CRED_DESC = valorLiquido,
                    SLD_CRED = 0
                });

                // Later rates of the same code add only their own computed credit, because their
                // adjustment totals are forced to 0.
                totalCreditos += valorLiquido;
            }

            //ajustas os Códigos de créditos não encontrados na TAB_EFDContribuicoesM110M510
            var outrosAjustes = ajustes.Where(a => !codigosCreditos.Contains(a.CodigoCredito)).GroupBy(a => a.CodigoCredito).Select(g => g.First()).ToList();

            foreach (var ajuste in outrosAjustes)
            {
                // This loop has no computed credit, so the net value comes from adjustments alone:
                // increases minus reductions.
                valorCredito = 0;

                var ajustesAcrescimoReducao = ajustes.Where(x => x.CodigoCredito == ajuste.CodigoCredito && x.IndicadorAjuste == IndicadorAjusteEFDContribuicoes.Reducao).ToList();
                GeraRegistroM510(ref registroM510, ajustesAcrescimoReducao);

                var ajustesAcrescimo = ajustes.Where(x => x.CodigoCredito == ajuste.CodigoCredito && x.IndicadorAjuste == IndicadorAjusteEFDContribuicoes.Acrescimo).ToList();
                GeraRegistroM510(ref registroM510, ajustesAcrescimo);

                var totalReducao = registroM510.Where(x => x.CodigoCredito == ajuste.CodigoCredito && x.IND_AJ == IndicadorAjusteEFDContribuicoes.Reducao).Sum(x => x.VL_AJ);
                var totalAcrescimo = registroM510.Where(x => x.CodigoCredito == ajuste.CodigoCredito && x.IND_AJ == IndicadorAjusteEFDContribuicoes.Acrescimo).Sum(x => x.VL_AJ);

                var valorLiquido = valorCredito + totalAcrescimo - totalReducao;

                // Rate, base and computed credit are 0 because the row exists only to carry
                // adjustments.
                registroM500.Add(new MV_M500
                {
                    COD_CRED = ajuste.CodigoCredito,
                    ALIQ = 0,
                    VL_CRED = 0,
                    VL_BC = 0,
                    IND_CRED_ORI = 0,
                    VL_AJUS_ACRES = totalAcrescimo,
                    VL_AJUS_REDUC = totalReducao,
                    VL_CRED_DIF = 0,
                    IND_DESC_CRED = 0,
                    VL_CRED_DISP = valorLiquido,
                    VL_CRED_DESC = valorLiquido,
                    SLD_CRED = 0
                });

                totalCreditos += valorLiquido;
            }

            // The total includes the rows that carry only adjustments.
            return totalCreditos;
        }

        /// <summary>
        /// Adds one detail row without checking it. Its VL_BC_COFINS (valorBaseReal) is what
        /// GeraRegistroM500 groups and sums, and the cumulative base is always 0.
        /// </summary>
        private void GravaRegistroM505(ref List<MV_M505> registroM505, int codigoCredito,
                                        string naturezaBaseCalculoCredito, string cst, decimal aliquota,
                                        decimal valorBaseCalculoTotal, decimal valorBaseCalculoNaoCumulativa, decimal valorBaseReal)
        {
            registroM505.Add(new MV_M505
            {
                COD_CRED = codigoCredito,
                NAT_BC_CRED = naturezaBaseCalculoCredito,
                CST = cst,
                ALIQ_COFINS = aliquota,
                VL_BC_COFINS_TOT = valorBaseCalculoTotal,
                VL_BC_COFINS_CUM = 0,
                VL_BC_COFINS_NC = valorBaseCalculoNaoCumulativa,
                VL_BC_COFINS = valorBaseReal,
            });
        }

        private void GeraRegistroM510(ref List<MV_M510> registroM510, List<TAB_EFDContribuicoesM110M510> ajustes)
        {
            // A null list adds nothing, and so does an empty one.
            if (ajustes != null)
            {
                foreach (var ajuste in ajustes)
                {
                    // DT_REF is written as ddMMyyyy text. A null Valor is stored as 0, so it adds
                    // nothing to the adjustment totals.
                    registroM510.Add(new MV_M510
                    {
                        CodigoCredito = ajuste.CodigoCredito,
                        COD_AJ = ajuste.CodigoAjuste,
                        DESCR_AJ = ajuste.DescricaoAjuste,
                        NUM_DOC = ajuste.NumeroDocumento,
                        IND_AJ = ajuste.IndicadorAjuste,
                        DT_REF = ConversorHelper.Date(ajuste.DataReferencia.ToString()).ToString("ddMMyyyy"),
                        VL_AJ = ajuste.Valor ?? 0
                    });
                }
            }
        }

        /// <summary>
        /// The parameter is used in place of the field for the month, but the company still comes
        /// from _codEmpresasMatriz.
        /// </summary>
        private void ApagaSaldoCreditoMesApuracao(int _anoMes)
        {
            // Selects only the balances created by the apuração for this month and company.
            var filtros = new RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.Entidades.Filtros();
            filtros.AnoMes = _anoMes;
            filtros.FiltrarGeradoPelaApuracao = true;
            filtros.GeradoPelaApuracao = true;

            filtros.CodEmpresasMatriz = _codEmpresasMatriz;

            // The balances are loaded before the transaction opens, so the list shows the state
            // before the reset below.
            var saldoCreditos = new RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.ConsultarSaldosCreditos(_db).CarregarDados(filtros).ToList();

            using (var dbContextTransaction = _db.Database.BeginTransaction())
            {
                try
                {
                    //zera os creditos utilizados da empresa ate o mes apurado
                    var sql = string.Format("UPDATE TAB_EFDContribuicoesSaldosCreditos Set ValorUsado = {0} WHERE CodEmpresasMatriz = @p0 AND AnoMes <= @p1;", 0);
                    _db.Database.ExecuteSqlCommand(sql, _codEmpresasMatriz, _anoMes);
                    _db.SaveChanges();

                    if (saldoCreditos != null && saldoCreditos.Count > 0)
                    {
                        // Deletes the balances loaded above by their Cod, in the same transaction
                        // as the reset, so both steps are committed together.
                        new RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.ExcluirSaldosCreditos(_db).Excluir(saldoCreditos.Select(x => x.Cod).ToList(), false);
                    }

                    dbContextTransaction.Commit();
                }
                catch (RegraDeNegocioException ex)
                {
                    dbContextTransaction.Rollback();
                    // After the rollback, the exception is thrown again with the same message and
                    // the original as its inner exception.
                    throw new RegraDeNegocioException(ex.Message, ex);
                }
            }
        }


    }
}
