using System;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ValoresRetidosFonte;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using ERP_Dominio = Jalritor.ERP.Dominio;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito
{
    /// <summary>
    /// Construtor dos registros de apuração dos blocos M200 a M630.
    /// </summary>
    public partial class GeraRegistroApuracao
    {
        #region Painel de controle

        /// <summary>
        /// Gera o registro M200 da tabela Apuração da Contribuição para o PIS/Pasep, pois é a união do bloco M210.
        /// </summary>
        /// <param name="persiste">Define se fará a persistência do consumo do Valor retido na fonte na base de dados.</param>
        private decimal GeraM200(ref MV_M200 registroM200, List<MV_M210> registroM210, decimal totalCreditoPeriodoPIS, bool persiste = true)
        {
            // This sum is returned under any regime, while the M200 amounts below stay zero unless
            // the regime is non-cumulative.
            var valorContribPeriodo = registroM210.Sum(x => x.VL_CONT_PER);
            decimal valorTotalContNc = 0;
            if (_regimeApuracaoContribuicao == RegimeApuracaoContribuicoes.EscrituracaoExclusivamenteNaoCumulativo)
                valorTotalContNc = valorContribPeriodo;

            // When the period's credits exceed the contribution, this is negative. No withholding
            // is then consumed, and VL_CONT_NC_REC below is negative as well.
            decimal valorTotContNcDev = 0;
            if (_regimeApuracaoContribuicao == RegimeApuracaoContribuicoes.EscrituracaoExclusivamenteNaoCumulativo)
                valorTotContNcDev = valorContribPeriodo - totalCreditoPeriodoPIS;

            // Withholding is consumed only when something is owed, so PegaValorSaldoRetencoes
            // always receives a positive amount from here. For example, contribution 1000 and
            // credit 300 give 700 owed. With 500 of withholding available, VL_RET_NC is 500 and
            // VL_CONT_NC_REC is 200.
            decimal valorRetencao = 0;
            if (_regimeApuracaoContribuicao == RegimeApuracaoContribuicoes.EscrituracaoExclusivamenteNaoCumulativo && valorTotContNcDev > 0)
                valorRetencao = PegaValorSaldoRetencoes(TipoPISCOFINS.PIS, valorTotContNcDev, persiste);

            registroM200 = new MV_M200()
            {
                VL_TOT_CONT_NC_PER = valorTotalContNc,  // Valor total da contribuição para o PIS/PASEP não-cumulativa
                VL_TOT_CRED_DESC = totalCreditoPeriodoPIS,  // Valor de créditos vinculados à receita do período
                VL_TOT_CRED_DESC_ANT = 0,   // Valor de créditos apurados em períodos anteriores
                VL_TOT_CONT_NC_DEV = valorTotContNcDev,     // Valor total da contribuição para o PIS/PASEP não-cumulativa devida, antes da dedução de retenção na fonte de terceiros, relativa a fatos geradores anteriores
                VL_RET_NC = valorRetencao,  // Valor de retenção na fonte do PIS/Pasep não-cumulativa
                VL_CONT_NC_REC = valorTotContNcDev - valorRetencao  // Valor total da contribuição para o PIS/PASEP não-cumulativa devida, após a dedução de retenção na fonte de terceiros
            };

            return valorContribPeriodo;
        }

        private void GravaRegistroM210(ref List<MV_M210> registroM210, string codigoContribuicao, decimal aliquota, decimal baseCalculo, decimal valor, decimal BaseQuantidade, decimal valorExclusaoGeral, decimal valorExclusaoEspecifico, decimal valorReceitaBruta, decimal valorAjusteReducao, decimal valorAjusteAcrescimo)
        {
            // The incoming valor is always overwritten here and is recomputed from base and rate.
            valor = ConversorHelper.Round((baseCalculo * aliquota / 100), 2);
            if (valorExclusaoGeral > 0 || valorExclusaoEspecifico > 0)
            {
                // Cooperative exclusions reduce the base before the rate is applied. For example,
                // base 10000 with exclusions 2000 at 1.65 gives 8000 × 1.65 / 100 = 132.00. The
                // stored VL_BC_CONT is the base after exclusions, and M211 adds them back.
                // Exclusions that are zero or negative leave the base unchanged.
                baseCalculo -= (valorExclusaoGeral + valorExclusaoEspecifico);
                valor = ConversorHelper.Round((baseCalculo * aliquota / 100), 2);
            }

            // VL_CONT_PER is the computed value plus the increase adjustment minus the reduction
            // adjustment. GeraM200 sums this field.
            registroM210.Add(new MV_M210()
            {
                CodigoContribuicao = codigoContribuicao, //	PISCOFINS_CODIGO_CONTRIBUICAO_WEB_2147_LITERAL,// true,3,P_COD_CTA
                VL_REC_BRT = valorReceitaBruta,
                VL_BC_CONT = baseCalculo,		    //TOTALBASE,	6,	A coluna B do cálculo da apuração mensal do Pis
                VL_AJUS_ACRES_BC_PIS = 0,	//P_VL_AJUSTE_ACRESCIMO_BC_PIS ,	false,13,A coluna C temos o valor de quando entra no cálculo de PIS mas não entrou no cálculo de COFINS por exemplo
                VL_AJUS_REDUC_BC_PIS = 0,	//P_VL_AJUSTE_REDUCAO_BC_PIS,	false,13,
                VL_BC_CONT_AJUS = baseCalculo,	//TOTALBASE,	true,15,
                ALIQ_PIS = aliquota,	//P_ALIQUOTA_PIS_REAIS,	false,21,
                QUANT_BC_PIS = BaseQuantidade,	//P_TOTAL_QUANTIDADE,	false,21,
                ALIQ_PIS_QUANT = BaseQuantidade > 0 ? aliquota : 0,
                VL_CONT_APUR = valor,	//P_RETORNO_VALOR,	false,21,
                VL_AJUS_ACRES = valorAjusteAcrescimo,
                VL_AJUS_REDUC = valorAjusteReducao,
                VL_CONT_DIFER = 0,
                VL_CONT_DIFER_ANT = 0,
                VL_CONT_PER = valor + valorAjusteAcrescimo - valorAjusteReducao,
                VALOR_EX_ESPECIFICO = valorExclusaoEspecifico,
                VALOR_EX_GERAL = valorExclusaoGeral
            });
        }

        private void GeraRegistroM211(ref List<MV_M211> registroM211, List<MV_M210> registroM210)
        {
            // Several M210 rows can share a contribution code, so exclusions and base are totalled
            // per code.
            var agrupado = registroM210.GroupBy(a => new { a.CodigoContribuicao })
                 .Select(g => {
                     return new
                     {
                         CodigoContribuicao = g.Key.CodigoContribuicao,
                         ValorExclusaoGeral = g.Sum(x => x.VALOR_EX_GERAL),
                         ValorExclusaoEspecifico = g.Sum(x => x.VALOR_EX_ESPECIFICO),
                         ValorBaseCalculo = g.Sum(x => x.VL_BC_CONT)
                     };
                 }).ToList();

            foreach (var r in agrupado)
            {
                registroM211.Add(new MV_M211()
                {
                    CodigoContribuicao = r.CodigoContribuicao,
                    IND_TIP_COOP = _indicadorTipoSociedadeCooperativa,
                    VL_BC_CONT_ANT_EXC_COOP = r.ValorBaseCalculo + r.ValorExclusaoGeral + r.ValorExclusaoEspecifico,
                    VL_EXC_COOP_GER = r.ValorExclusaoGeral,
                    VL_EXC_ESP_COOP = r.ValorExclusaoEspecifico,
                    VL_BC_CONT = r.ValorBaseCalculo
                });
            }
        }

        /// <summary>
        /// Registro de ajustes da Contribuição para o PIS/Pasep ou do
        /// COFINS.
        /// </summary>
        private void GeraRegistrosM220(ref List<MV_M220> registroM220, List<byte> codigosContribuicao, TipoPISCOFINS tipo)
        {
            // Only the current company and month are read, and only rows of the given PIS or
            // COFINS type whose code is in the list.
            var ajustes = _db.TAB_EFDContribuicoesM220M620.Where(x =>
               x.CodEmpresasMatriz == _codEmpresasMatriz &&
               x.AnoMes == _anoMes &&
               codigosContribuicao.Contains(x.CodigoContribuicao) && x.Tipo == tipo
               ).Select(a => a).ToList();

            foreach (var x in ajustes)
            {
                // One M220 is written per stored row, not aggregated. A missing value becomes 0.
                registroM220.Add(new MV_M220()
                {
                    CodigoContribuicao = x.CodigoContribuicao.ToString(),       // 4, COD_CTA,
                    IND_AJ = x.IndicadorAjuste.Int(),              // 5, IND_AJ,
                    VL_AJ = x.Valor ?? 0,                            // 6, VL_AJ,
                    COD_AJ = x.CodigoAjuste,                       // 7, COD_AJ,
                    NUM_DOC = x.NumeroDocumento,                       // 8, NUM_DOC,
                    DESCR_AJ = x.DescricaoAjuste,                        // 9, DESCR_AJ,
                    DT_REF = ConversorHelper.Date(x.DataReferencia.ToString()).ToString("ddMMyyyy") // 10, DT_REF
                });
            }
        }

        /// <summary>
        /// "PegaValorSaldoRetencoes" é a responsável por devolver a soma de saldo volumarios retidos
        /// e picar, se necessário o registro de TAB_EFDContribuicoesSaldosValoresRetidosFonte para ficar igual ao que foi usado 
        /// para pagar as contribuições do PIS e/ou COFINS nos campos VL_RET_NC e/ou VL_RET_CUM do registro da EFD-Contribuições.
        /// </summary>
        /// <param name="tipo">Tipo PIS ou COFINS</param>
        /// <param name="valorContribuicao">Valor da contribuição do Pis ou COFINS</param>
        /// <param name="persiste">Define se fará a persistência do consumo do Valor retido na fonte na base de dados.</param>
        /// <returns>Devolve valor para ser gravado em M200 campo VL_RET_NC ou VL_RET_CUM ou em M500 campo VL_RET_CUM ou vl_ret_nc</returns>
        private decimal PegaValorSaldoRetencoes(TipoPISCOFINS tipo, decimal valorContribuicao, bool persiste = true)
        {
            decimal RetornoValorRetencao = 0;
            decimal total = 0;

            // Only positive balances from this month or earlier are read, oldest month first, so
            // older withholding is used up before newer.
            var retencoesPisCofins = (from s in _db.TAB_EFDContribuicoesSaldosValoresRetidosFonte
                                      where
                                      s.CodEmpresasMatriz == _codEmpresasMatriz &&
                                      s.AnoMes <= _anoMes &&
                                      (int)s.Tipo == (int)tipo && s.ValorSaldoRetencao > 0
                                      orderby s.AnoMes
                                      select new
                                      {
                                          s.Cod,
                                          s.AnoMes,
                                          s.IndicadorNaturezaRetencao,
                                          Saldo = s.ValorSaldoRetencao,
                                      }).ToList();
            decimal saldoUsado = 0;
            // Each balance is taken whole or only as far as needed. For example, owing 700 with
            // balances 400 then 500 uses 400 and then 300, returns 700, and leaves 200 in the
            // second.
            foreach (var item in retencoesPisCofins)
            {
                saldoUsado = item.Saldo.GetValueOrDefault();
                if (saldoUsado <= valorContribuicao)
                    total += saldoUsado;
                else if (saldoUsado > valorContribuicao)
                {
                    saldoUsado = valorContribuicao;
                    total += saldoUsado;
                }
                valorContribuicao -= saldoUsado;
                // Every consumed balance is recorded, including a partial one. The persiste flag
                // only decides whether the database is updated.
                AjustaSaldoRetencao(saldoUsado, item.Cod, persiste);

                // This stops as soon as the amount is covered, so later balances are untouched.
                if (valorContribuicao <= 0)
                    break;
            }

            RetornoValorRetencao = total;

            return RetornoValorRetencao;
        }

        private void AjustaSaldoRetencao(decimal saldoUsado, int cod, bool persiste)
        { 
            // The updated balance is added to the list even when persiste is false.
            tabEFDContribuicoesSaldosValoresRetidosFonte.Add(new GravarValoresRetidosFonte(_db).AtualizarSaldo(cod, saldoUsado, persiste));
        }

        /// <summary>
        /// "RetornaAjustesContribuicao" é responsável por devolver uma lista de MV_AjustesContribuicao
        /// para ser utilizado no registro da EFD-Contribuições como M220 e M620.
        /// </summary>
        private List<MV_AjustesContribuicao> RetornaAjustesContribuicao(byte codigoContribuicao, int anoMes, TipoPISCOFINS tipo)
        {
            // Adjustments are summed per indicator. A group whose values are all null yields 0.
            return _db.TAB_EFDContribuicoesM220M620.Where(x =>
            x.CodEmpresasMatriz == _codEmpresasMatriz &&
            x.AnoMes == _anoMes &&
            x.CodigoContribuicao == codigoContribuicao && x.Tipo == tipo)
                .GroupBy(x => new { x.IndicadorAjuste })
                 .Select(g => new MV_AjustesContribuicao
                 {
                     Valor = g.Sum(v => v.Valor) ?? 0,
                     IndicadorAjuste = g.Key.IndicadorAjuste
                 }).ToList();

        }


        #endregion Painel de controle
    }
}
