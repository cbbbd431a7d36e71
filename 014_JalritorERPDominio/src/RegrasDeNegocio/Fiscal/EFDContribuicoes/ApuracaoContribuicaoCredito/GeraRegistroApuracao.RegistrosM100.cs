/*
 * Builds the PIS credit lines of the EFD-Contribuições apuração (M100) from detail rows (M105) and
 * the adjustments stored for the company and period (M110), then nests these lines, and their
 * COFINS counterparts (M500, M505, M510), into the apuração. GravaRegistroM105 collects detail
 * rows one at a time. GeraRegistroM100 groups them by credit code and rate, computes each credit
 * and writes adjustment rows through GeraRegistroM110. AtualizaApuracaoCredito must run last, once
 * all lists are filled. The M110 list is shared across calls and decides which line of a code
 * carries that code's adjustments.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito
{
    public partial class GeraRegistroApuracao
    {
        #region [ Métodos ]

        /// <summary>
        /// Reads the class-level lists, not parameters, and appends them to _apuracao, so the lists
        /// must be complete before this call.
        /// </summary>
        private void AtualizaApuracaoCredito()
        {
            // Runs only after the M100/M500 and detail lists are filled. Details join their line
            // on code and rate, while adjustments, which carry a code alone, join the first line
            // of their code, the one whose totals count them.
            _apuracao.M100.AddRange(registroM100);
            foreach (MV_M100 item in _apuracao.M100)
            {
                item.M105.AddRange(registroM105.Where(x => x.COD_CRED == item.COD_CRED && x.ALIQ_PIS == item.ALIQ).ToList());
                // Reference comparison picks this exact object, so a second line of the same code
                // with equal values is still not chosen.
                if (ReferenceEquals(_apuracao.M100.First(x => x.COD_CRED == item.COD_CRED), item))
                    item.M110.AddRange(registroM110.Where(x => x.CodigoCredito == item.COD_CRED).ToList());
            }
            // Mirrors the PIS pass for COFINS, matching details on ALIQ_COFINS instead of
            // ALIQ_PIS.
            _apuracao.M500.AddRange(registroM500);
            foreach (MV_M500 item in _apuracao.M500)
            {
                item.M505.AddRange(registroM505.Where(x => x.COD_CRED == item.COD_CRED && x.ALIQ_COFINS == item.ALIQ).ToList());
                if (ReferenceEquals(_apuracao.M500.First(x => x.COD_CRED == item.COD_CRED), item))
                    item.M510.AddRange(registroM510.Where(x => x.CodigoCredito == item.COD_CRED).ToList());
            }
        }

        /// <summary>
        /// Adds one line per code and rate with a base, plus one line per adjustment-only code, and
        /// returns the sum of VL_CRED_DISP over the lines it adds.
        /// </summary>
        private decimal GeraRegistroM100(ref List<MV_M100> registroM100, List<MV_M105> registroM105, ref List<MV_M110> registroM110)
        {
            var _toReturn = 0m;
            // Two rows of code 101 at rate 1.65 with bases 600 and 400 become the single tuple
            // (101, 1.65, 1000). Groups keep the order in which each key first appears, and that
            // order decides which rate of a code counts as its first.
            List<(int CodigoCredito, decimal Aliquota, decimal BaseCalculo)> tempRegistroM105 = registroM105.GroupBy(c => new { c.COD_CRED, c.ALIQ_PIS }).Select(g => (g.Key.COD_CRED,
                                                                                                                                                                g.Key.ALIQ_PIS,
                                                                                                                                                                g.Sum(x => x.VL_BC_PIS))).ToList();

            List<int> codigosCreditos = tempRegistroM105.Select(x => x.CodigoCredito).ToList();

            // Holds both reductions and increases for this company and period, PIS only. Every
            // code and indicator below is filtered from this list in memory.
            List<TAB_EFDContribuicoesM110M510> listaTotal = _db.TAB_EFDContribuicoesM110M510.Where(a => a.CodEmpresasMatriz == _codEmpresasMatriz && a.AnoMes == _anoMes && a.Tipo == TipoPISCOFINS.PIS).ToList();

            decimal vlCred = 0;
            foreach ((int CodigoCredito, decimal Aliquota, decimal BaseCalculo) valor in tempRegistroM105)
            {
                int codigoCredito = valor.CodigoCredito;
                vlCred = 0;
                if (valor.BaseCalculo > 0)
                {
                    // Base 1000 at rate 1.65 gives 1000 × 1.65 / 100 = 16.50. A zero or negative
                    // base leaves the credit at 0.
                    vlCred = (valor.BaseCalculo * valor.Aliquota / 100).Round(2);
                }
                // Checked before the adds below, so the rows this iteration writes do not count
                // against it, while the rows written for the code's first rate do count when a
                // later rate of that code comes up.
                bool ajustesJaGerados = registroM110.Any(x => x.CodigoCredito == codigoCredito);
                List<TAB_EFDContribuicoesM110M510> ajusteReducao = listaTotal.Where(x => x.CodigoCredito == codigoCredito && x.IndicadorAjuste == IndicadorAjusteEFDContribuicoes.Reducao).ToList();
                // Reductions are written before increases, so the M110 rows of a code come in that
                // order.
                if (!ajustesJaGerados) GeraRegistroM110(ref registroM110, ajusteReducao);
                List<TAB_EFDContribuicoesM110M510> ajusteAcrescimo = listaTotal.Where(x => x.CodigoCredito == codigoCredito && x.IndicadorAjuste == IndicadorAjusteEFDContribuicoes.Acrescimo).ToList();
                if (!ajustesJaGerados) GeraRegistroM110(ref registroM110, ajusteAcrescimo);
                // The adjustments of a code go to the line of its first rate only: a later rate
                // finds them in the shared M110 list already and takes none.
                decimal vlAjusReduc = ajustesJaGerados ? 0 : registroM110.Where(x => x.CodigoCredito == codigoCredito && x.IND_AJ == IndicadorAjusteEFDContribuicoes.Reducao).Sum(x => x.VL_AJ);
                decimal vlAjusAcres = ajustesJaGerados ? 0 : registroM110.Where(x => x.CodigoCredito == codigoCredito && x.IND_AJ == IndicadorAjusteEFDContribuicoes.Acrescimo).Sum(x => x.VL_AJ);
                // With credit 16.50, increases 2.00 and reductions 0.50, the available credit is
                // 18.00. The full amount is recorded as used, and the balance is 0.
                decimal vlCredDispQuadro3 = vlCred + vlAjusAcres - vlAjusReduc;
                registroM100.Add(new MV_M100()
                {
                    COD_CRED = valor.CodigoCredito,
                    ALIQ = valor.Aliquota,
                    VL_CRED = vlCred, // Calculado na apuração
                    VL_BC = valor.BaseCalculo,
                    IND_CRED_ORI = 0,
                    VL_AJUS_ACRES = vlAjusAcres,
                    VL_AJUS_REDUC = vlAjusReduc,
                    VL_CRED_DIF = 0,
                    IND_DESC_CRED = 0,
                    VL_CRED_DISP = vlCredDispQuadro3,
                    VL_CRED_DESC = vlCredDispQuadro3,
                    SLD_CRED = 0
                });
                _toReturn += vlCredDispQuadro3;
            }
            // Takes adjustment codes that have no detail base, one entry per code. The entry only
            // supplies the code, and the full lists are read again below.
            List<TAB_EFDContribuicoesM110M510> ajustesSemBaseCalculo = listaTotal.Where(a => !codigosCreditos.Contains(a.CodigoCredito)).GroupBy(a => a.CodigoCredito).Select(g => g.First()).ToList();
            foreach (TAB_EFDContribuicoesM110M510 ajuste in ajustesSemBaseCalculo)
            {
                vlCred = 0;
                List<TAB_EFDContribuicoesM110M510> ajusteReducao = listaTotal.Where(x => x.CodigoCredito == ajuste.CodigoCredito && x.IndicadorAjuste == IndicadorAjusteEFDContribuicoes.Reducao).ToList();
                GeraRegistroM110(ref registroM110, ajusteReducao);
                List<TAB_EFDContribuicoesM110M510> ajusteAcrescimo = listaTotal.Where(x => x.CodigoCredito == ajuste.CodigoCredito && x.IndicadorAjuste == IndicadorAjusteEFDContribuicoes.Acrescimo).ToList();
                GeraRegistroM110(ref registroM110, ajusteAcrescimo);
                decimal vlAjusReduc = registroM110.Where(x => x.CodigoCredito == ajuste.CodigoCredito && x.IND_AJ == IndicadorAjusteEFDContribuicoes.Reducao)
                                                  .Sum(x => x.VL_AJ);
                decimal vlAjusAcres = registroM110.Where(x => x.CodigoCredito == ajuste.CodigoCredito && x.IND_AJ == IndicadorAjusteEFDContribuicoes.Acrescimo)
                                                  .Sum(x => x.VL_AJ);
                // The credit is 0 here, so the line is increases minus reductions. A code with
                // only a 3.00 reduction yields -3.00.
                decimal vlCredDispQuadro3 = vlCred + vlAjusAcres - vlAjusReduc;
                // Rate, base and credit are 0. AtualizaApuracaoCredito therefore matches details
                // on rate 0, and this line's only children are its adjustments.
                registroM100.Add(new MV_M100()
                {
                    COD_CRED = ajuste.CodigoCredito,
                    ALIQ = 0,
                    VL_CRED = 0,
                    VL_BC = 0,
                    IND_CRED_ORI = 0,
                    VL_AJUS_ACRES = vlAjusAcres,
                    VL_AJUS_REDUC = vlAjusReduc,
                    VL_CRED_DIF = 0,
                    IND_DESC_CRED = 0,
                    VL_CRED_DISP = vlCredDispQuadro3,
                    VL_CRED_DESC = vlCredDispQuadro3,
                    SLD_CRED = 0
                });
                _toReturn += vlCredDispQuadro3;
            }
            return _toReturn;
        }

        /// <summary>
        /// VL_BC_PIS takes valorBaseReal, which is the value GeraRegistroM100 sums into the line's
        /// base. The cumulative base is always 0.
        /// </summary>
        private void GravaRegistroM105(ref List<MV_M105> registroM105, int codigoCredito, string naturezaBaseCalculoCredito, string cst, decimal aliquota, decimal valorBaseCalculoTotal, decimal valorBaseCalculoNaoCumulativa, decimal valorBaseReal)
        {
            registroM105.Add(new MV_M105()
            {
                COD_CRED = codigoCredito,
                NAT_BC_CRED = naturezaBaseCalculoCredito,
                CST = cst,
                ALIQ_PIS = aliquota,
                VL_BC_PIS_TOT = valorBaseCalculoTotal,
                VL_BC_PIS_CUM = 0,
                VL_BC_PIS_NC = valorBaseCalculoNaoCumulativa,
                VL_BC_PIS = valorBaseReal
            });
        }
        private void GeraRegistroM110(ref List<MV_M110> registroM110, List<TAB_EFDContribuicoesM110M510> ajustes)
        {
            // A null list adds nothing, as does an empty one.
            if (ajustes != null)
            {
                foreach (TAB_EFDContribuicoesM110M510 itemAjuste in ajustes)
                {
                    registroM110.Add(new MV_M110()
                    {
                        CodigoCredito = itemAjuste.CodigoCredito,
                        COD_AJ = itemAjuste.CodigoAjuste,
                        DESCR_AJ = itemAjuste.DescricaoAjuste,
                        NUM_DOC = itemAjuste.NumeroDocumento,
                        IND_AJ = itemAjuste.IndicadorAjuste,
                        DT_REF = itemAjuste.DataReferencia.ToString().Date().ToString("ddMMyyyy"),
                        VL_AJ = itemAjuste.Valor.GetValueOrDefault()
                    });
                }
            }
        }

        #endregion
    }
}
