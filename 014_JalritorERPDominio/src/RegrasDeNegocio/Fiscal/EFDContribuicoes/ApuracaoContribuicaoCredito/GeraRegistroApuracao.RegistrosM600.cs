/*
 * Builds the COFINS contribution side of the calculation. GravaRegistroM610 appends one M610 line
 * per contribution code and rate, taking exclusions off the base. GeraRegistroM611 and GeraM600
 * then aggregate that list, so the M610 list must be complete before either is called. GeraM600
 * sets credits and withholdings against the summed contribution. M620 adjustments, cooperative
 * exclusions and payroll (M350) are read from the database for the company in _codEmpresasMatriz,
 * and GeraRateioValorBaseCalculo prorates a credit base over the three revenue totals held in
 * _apuracao.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito
{
    public partial class GeraRegistroApuracao
    {

        #region Métodos
        /// <summary>
        /// The _anoMes parameter hides the field of the same name, so the month compared is the
        /// caller's argument, while the company still comes from the _codEmpresasMatriz field.
        /// </summary>
        private MV_ExclusaoBase RetornaExclusaoBase(byte codigoContribuicao, int _anoMes, TipoPISCOFINS tipo)
        {
            // Returns null when there is no row for the month, code and type; null amounts in a
            // row become 0.
            var exclusaoBase =
                (from x in _db.TAB_EFDContribuicoesExclusaoBaseCooperativa
                 where x.CodEmpresasMatriz == _codEmpresasMatriz &&
                       x.AnoMes == _anoMes &&
                       x.CodigoContribuicao == codigoContribuicao &&
                       x.Tipo == tipo
                 select new MV_ExclusaoBase
                 {
                     ValorExclusaoGeral = x.ValorExclusaoGeral ?? 0,
                     ValorExclusaoEspecifico = x.ValorExclusaoEspecifico ?? 0
                 }).FirstOrDefault();

            return exclusaoBase;
        }

        /// <summary>
        /// Builds M600 from the M610 list and returns the summed period contribution whatever the
        /// regime.
        /// </summary>
        private decimal GeraM600(ref MV_M600 registroM600, List<MV_M610> registroM610, decimal totalCreditoPeriodoCOFINS, bool persiste = true)
        {
            decimal VL_CONT_PER;
            decimal VL_TOT_CONT_NC_PER = 0;
            decimal VL_TOT_CONT_NC_DEV = 0;

            decimal VL_RET_NC = 0;
            // Always 0 here.
            decimal VL_TOT_CRED_DESC_ANT = 0;

            // The period contributions already include each line's adjustments, so no adjustment
            // is applied again here; an empty list gives 0. For example, lines of 608.00 and
            // 152.00 sum to 760.00.
            VL_CONT_PER = (from x in registroM610 select x.VL_CONT_PER).Sum();

            VL_TOT_CONT_NC_PER = 0M;
            // The total contribution and the amount due stay 0 unless the regime is
            // non-cumulative, as in M200.
            if (_regimeApuracaoContribuicao == RegimeApuracaoContribuicoes.EscrituracaoExclusivamenteNaoCumulativo)
            {
                VL_TOT_CONT_NC_PER = VL_CONT_PER;
            }

            VL_TOT_CONT_NC_DEV = 0M;
            if (_regimeApuracaoContribuicao == RegimeApuracaoContribuicoes.EscrituracaoExclusivamenteNaoCumulativo)
            {
                // This is not floored at zero, so credits above the contribution give a negative
                // amount due.
                VL_TOT_CONT_NC_DEV = VL_CONT_PER - totalCreditoPeriodoCOFINS;
            }

            //Retenções
            VL_RET_NC = 0M;
            // Withholdings are looked up only when something is due. For example, 1000 due minus
            // 300 credit leaves 700; with a 200 withholding, 500 is left to pay.
            if (_regimeApuracaoContribuicao == RegimeApuracaoContribuicoes.EscrituracaoExclusivamenteNaoCumulativo &&
                VL_TOT_CONT_NC_DEV > 0)
            {
                // The amount due and the persiste flag are passed through unchanged, and the
                // withholding value returned is used as it stands.
                VL_RET_NC = PegaValorSaldoRetencoes(TipoPISCOFINS.COFINS, VL_TOT_CONT_NC_DEV, persiste);
            }

            // A new M600 object is assigned through the ref parameter on every call. Outside the
            // non-cumulative regime the contribution, amount due, withholding and amount to pay
            // are all 0, while VL_TOT_CRED_DESC still carries the credit total passed in.
            registroM600 = new MV_M600
            {
                VL_TOT_CONT_NC_PER = VL_TOT_CONT_NC_PER,
                VL_TOT_CRED_DESC = totalCreditoPeriodoCOFINS,
                VL_TOT_CRED_DESC_ANT = VL_TOT_CRED_DESC_ANT,
                VL_TOT_CONT_NC_DEV = VL_TOT_CONT_NC_DEV,
                VL_RET_NC = VL_RET_NC,
                VL_CONT_NC_REC = VL_TOT_CONT_NC_DEV - VL_RET_NC
            };

            // The summed contribution is returned even when the regime leaves VL_TOT_CONT_NC_PER
            // at 0 in M600.
            return VL_CONT_PER;
        }

        /// <summary>
        /// Appends one M610 line. The contribution is computed here from baseCalculo and aliquota.
        /// The base-level adjustment fields are set to 0, so the adjusted base always equals the
        /// base after exclusions.
        /// </summary>
        private void GravaRegistroM610(ref List<MV_M610> registroM610, string codigoContribuicao, decimal aliquota, decimal baseCalculo, decimal valor, decimal BaseQuantidade, decimal valorExclusaoGeral, decimal valorExclusaoEspecifico, decimal valorReceitaBruta, decimal valorAjusteReducao, decimal valorAjusteAcrescimo)
        {
            decimal _valor;
            decimal _baseCalculo;

            // For example, base 1234.56 at rate 7.6 gives 93.82656, which rounds to 93.83.
            _valor = (baseCalculo * aliquota) / 100;
            _valor = Evvavex.Util.ConversorHelper.Round(_valor, 2);


            _baseCalculo = baseCalculo;
            // With any exclusion, the contribution is recomputed on the reduced base. For example,
            // base 10000 at 7.6 gives 760.00; with exclusions of 1500 + 500 the base is 8000,
            // giving 608.00.
            if (valorExclusaoGeral > 0 ||
                valorExclusaoEspecifico > 0)
            {
                // Nothing floors this at zero, so exclusions larger than the base give a negative
                // base and a negative contribution.
                _baseCalculo -= valorExclusaoGeral + valorExclusaoEspecifico;
                _valor = (_baseCalculo * aliquota) / 100;
                _valor = Evvavex.Util.ConversorHelper.Round(_valor, 2);
            }



            // The period contribution is the computed value plus the increase minus the reduction,
            // e.g. 608.00 + 20.00 − 8.00 = 620.00. The quantity rate repeats the rate only when a
            // quantity base is given. The exclusions are kept on the line so M611 can rebuild the
            // base as it was before them.
            registroM610.Add(new MV_M610
            {
                CodigoContribuicao = codigoContribuicao,
                VL_REC_BRT = valorReceitaBruta,
                VL_BC_CONT = _baseCalculo,

                VL_AJUS_ACRES_BC_COFINS = 0.0M,
                VL_AJUS_REDUC_BC_COFINS = 0.0M,
                VL_BC_CONT_AJUS = _baseCalculo,

                ALIQ_COFINS = aliquota,
                QUANT_BC_COFINS = BaseQuantidade,
                ALIQ_COFINS_QUANT = ((BaseQuantidade > 0) ? aliquota : 0.0M),

                VL_CONT_APUR = _valor,
                VL_AJUS_ACRES = valorAjusteAcrescimo,
                VL_AJUS_REDUC = valorAjusteReducao,
                VL_CONT_DIFER = 0,
                VL_CONT_DIFER_ANT = 0,
                VL_CONT_PER = _valor + valorAjusteAcrescimo - valorAjusteReducao,

                VALOR_EX_ESPECIFICO = valorExclusaoEspecifico,
                VALOR_EX_GERAL = valorExclusaoGeral
            });
        }

        private void GeraRegistroM611(ref List<MV_M611> registroM611, List<MV_M610> registroM610)
        {

            // One record per contribution code, with exclusions and bases summed over all M610
            // entries of that code.
            var retorno = (from a in registroM610
                           group a by new
                           {
                               // Only the code is grouped on, so M610 lines of the same code at
                               // different rates merge into one M611.
                               a.CodigoContribuicao
                           }
                               into g
                           select new { g.Key.CodigoContribuicao, ValorExclusaoGeral = g.Sum(x => x.VALOR_EX_GERAL), ValorExclusaoEspecifico = g.Sum(x => x.VALOR_EX_ESPECIFICO), ValorBaseCalculo = g.Sum(x => x.VL_BC_CONT) }).ToList();

            foreach (var item in retorno)
            {
                // The base before exclusions is the reduced base with the exclusions added back,
                // e.g. 8000 + 1500 + 500 = 10000. Every record gets the same cooperative type
                // indicator from the _indicadorTipoSociedadeCooperativa field.
                registroM611.Add(new MV_M611
                {
                    CodigoContribuicao = item.CodigoContribuicao,

                    IND_TIP_COOP = _indicadorTipoSociedadeCooperativa,
                    VL_BC_CONT_ANT_EXC_COOP = item.ValorBaseCalculo + item.ValorExclusaoGeral + item.ValorExclusaoEspecifico,
                    VL_EXC_COOP_GER = item.ValorExclusaoGeral,
                    VL_EXC_ESP_COOP = item.ValorExclusaoEspecifico,
                    VL_BC_CONT = item.ValorBaseCalculo
                });
            }
        }


        /// <summary>
        /// The contribution codes are matched as bytes in the query but stored as strings on M620,
        /// and the adjustment indicator is converted to int.
        /// </summary>
        private void GeraRegistrosM620(ref List<MV_M620> registroM620, List<byte> codigosContribuicao, TipoPISCOFINS tipo)
        {
            // Uses the _anoMes field for the month and keeps only the given contribution codes; a
            // null adjustment value becomes 0.
            List<TAB_EFDContribuicoesM220M620> registros = (from x in _db.TAB_EFDContribuicoesM220M620
                                                            where x.CodEmpresasMatriz == _codEmpresasMatriz &&
                                                                  x.AnoMes == _anoMes &&
                                                                  codigosContribuicao.Contains(x.CodigoContribuicao) &&
                                                              x.Tipo == tipo
                                                            select x).ToList();

            foreach (var item in registros)
            {
                // The reference date goes through ToString and ConversorHelper.Date and is then
                // written as ddMMyyyy, the same way as in M510.
                registroM620.Add(new MV_M620
                {
                    CodigoContribuicao = item.CodigoContribuicao.ToString(),


                    IND_AJ = Evvavex.Util.ConversorHelper.Int(item.IndicadorAjuste),
                    VL_AJ = item.Valor.GetValueOrDefault(),
                    COD_AJ = item.CodigoAjuste,
                    NUM_DOC = item.NumeroDocumento,
                    DESCR_AJ = item.DescricaoAjuste,
                    DT_REF = Evvavex.Util.ConversorHelper.Date(item.DataReferencia.ToString()).ToString("ddMMyyyy")
                });
            }
        }

        /// <summary>
        /// The revenue totals come from _apuracao and the result is not rounded. Each proration
        /// first checks that the matching revenue is above zero, which keeps the denominator from
        /// being zero as long as no revenue is negative.
        /// </summary>
        public decimal GeraRateioValorBaseCalculo(int codigoCredito, string cst, decimal baseCalculo)
        {
            decimal baseReceitaBruta1 = _apuracao.ReceitaBrutaNaoCumulativaTributadaMercadoInterno;
            decimal baseReceitaBruta2 = _apuracao.ReceitaBrutaNaoCumulativaNaoTributadaMercadoInterno;
            decimal baseReceitaBruta3 = _apuracao.ReceitaBrutaNaoCumulativaExportacao;
            decimal valorBaseCalculo = 0;

            // The first digit of the credit code picks the revenue share: 1 is taxed domestic, 2
            // is untaxed domestic, 3 is export. For example, code 101 takes the taxed domestic
            // share.
            string tipoExportacao = codigoCredito.ToString().Substring(0, 1);
            // The full base is the default, and it is returned as is for every CST outside the
            // prorated list.
            valorBaseCalculo = baseCalculo;
            // Only these CSTs are prorated; any other CST returns the base unchanged. For a
            // prorated CST, a first digit that is not part of its revenue group, or a zero revenue
            // for that digit, yields 0.
            if ((cst == "53") | (cst == "54") | (cst == "55") | (cst == "56") | (cst == "63") | (cst == "64") | (cst == "65") | (cst == "66"))
            {
                valorBaseCalculo = 0;
                // CSTs 53 and 63 split between taxed and untaxed domestic revenue, so a code
                // starting with 3 gets 0. For example, base 1000 with revenues 600 and 400 and
                // first digit 2 gives 400.
                if ((cst == "53") | (cst == "63"))
                {
                    if (tipoExportacao == "1")
                    {
                        if (baseReceitaBruta1 > 0)
                            valorBaseCalculo = baseCalculo * (baseReceitaBruta1 / (baseReceitaBruta1 + baseReceitaBruta2));
                    }
                    if (tipoExportacao == "2")
                    {
                        if (baseReceitaBruta2 > 0)
                            valorBaseCalculo = baseCalculo * (baseReceitaBruta2 / (baseReceitaBruta1 + baseReceitaBruta2));
                    }
                }
                // CSTs 54 and 64 split between taxed domestic revenue and export revenue, so a
                // code starting with 2 gets 0.
                if ((cst == "54") | (cst == "64"))
                {
                    if (tipoExportacao == "1")
                    {
                        if (baseReceitaBruta1 > 0)
                            valorBaseCalculo = baseCalculo * (baseReceitaBruta1 / (baseReceitaBruta1 + baseReceitaBruta3));
                    }
                    if (tipoExportacao == "3")
                    {
                        if (baseReceitaBruta3 > 0)
                            valorBaseCalculo = baseCalculo * (baseReceitaBruta3 / (baseReceitaBruta1 + baseReceitaBruta3));
                    }
                }
                // CSTs 55 and 65 split between untaxed domestic revenue and export revenue, so a
                // code starting with 1 gets 0.
                if ((cst == "55") | (cst == "65"))
                {
                    if (tipoExportacao == "2")
                    {
                        if (baseReceitaBruta2 > 0)
                            valorBaseCalculo = baseCalculo * (baseReceitaBruta2 / (baseReceitaBruta2 + baseReceitaBruta3));
                    }
                    if (tipoExportacao == "3")
                    {
                        if (baseReceitaBruta3 > 0)
                            valorBaseCalculo = baseCalculo * (baseReceitaBruta3 / (baseReceitaBruta2 + baseReceitaBruta3));
                    }
                }
                // The share is this revenue over the sum of all three. For example, base 1000 with
                // revenues 600/300/100 and digit 1 gives 1000 * 600 / 1000 = 600.
                if ((cst == "56") | (cst == "66"))
                {
                    if (tipoExportacao == "1")
                    {
                        if (baseReceitaBruta1 > 0)
                            valorBaseCalculo = baseCalculo * (baseReceitaBruta1 / (baseReceitaBruta1 + baseReceitaBruta2 + baseReceitaBruta3));
                    }
                    if (tipoExportacao == "2")
                    {
                        if (baseReceitaBruta2 > 0)
                            valorBaseCalculo = baseCalculo * (baseReceitaBruta2 / (baseReceitaBruta1 + baseReceitaBruta2 + baseReceitaBruta3));
                    }
                    if (tipoExportacao == "3")
                    {
                        if (baseReceitaBruta3 > 0)
                            valorBaseCalculo = baseCalculo * (baseReceitaBruta3 / (baseReceitaBruta1 + baseReceitaBruta2 + baseReceitaBruta3));
                    }
                }
            }

            return valorBaseCalculo;
        }

        /// <summary>
        /// Writes the payroll data straight into _apuracao.M350, replacing whatever it held before.
        /// </summary>
        private void GeraRegistroFolhaSalario()
        {
            var folhaSalario = RetornaFolhaSalario();

            // M350 is left unchanged when there is no payroll row for the month.
            if (folhaSalario != null)
                _apuracao.M350 = folhaSalario;

        }

        private MV_M350 RetornaFolhaSalario()
        {
            // When several rows match the company and month, FirstOrDefault uses one of them, and
            // null is returned when none match.
            var folhaSalario =
                (from x in _db.TAB_EFDContribuicoesM350
                 where x.CodEmpresasMatriz == _codEmpresasMatriz &&
                       x.AnoMes == _anoMes
                 select new MV_M350
                 {
                     // Null payroll amounts become 0.
                     VL_TOT_FOL = x.ValorTotalFolhaSalario ?? 0,
                     VL_EXC_BC = x.ValorTotalExclusaoBaseCalculo ?? 0,
                     VL_TOT_BC = x.ValorTotalBaseCalculo ?? 0,
                     ALIQ_PIS_FOL = x.AliquotaPIS ?? 0,
                     VL_TOT_CONT_FOL = x.ValorTotalContribuicaoFolhaSalario ?? 0
                 }).FirstOrDefault();
            return folhaSalario;
        }
        #endregion

    }
}
