/*
 * Builds the PIS and COFINS contribution blocks of an EFD-Contribuições period from the movement
 * lines in _movimento. Qualifying lines are grouped by contribution code, CST, rate and tax type,
 * and their amounts are summed. PIS groups then feed M210 details, the M211 records, M220
 * adjustments and the M200 total, and COFINS groups feed the matching M610, M611, M620 and M600
 * records. Both totals go back through ref parameters, and AtualizaApuracaoContribuicao then hangs
 * the records on _apuracao, so it must run after both blocks are built.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito
{
    public partial class GeraRegistroApuracao
    {
        /// <summary>
        /// The incoming ref totals are not read; they are overwritten with the results of GeraM200
        /// and GeraM600, which also receive the period credits and the persiste flag.
        /// </summary>
        private void GeraApuracaoContribuicao(ref decimal totalContribuicaoPIS, ref decimal totalContribuicaoCOFINS, decimal totalCreditoPeriodoPIS, decimal totalCreditoPeriodoCOFINS, Boolean persiste = true)
        {
            // A line is counted only if its register is in this list, its CST is below 49 and its
            // rate is above zero, so a line with CST 50 or a zero rate is left out. BaseQuantidade
            // is always 0 in each group.
            List<string> registros = new List<string>() { "A170", "C170", "C481", "C491", "C485", "C495", "F100", "D201", "D205" };
            //Agrupamento para Apuração de Contribuição PIS-COFINS
            var apuracao = _movimento.Where(mov => registros.Contains(mov.Registro) && mov.CST < 49 && mov.Aliquota > 0)
                .Select(mov => new { mov.CodigoContribuicao, mov.CST, mov.Aliquota, mov.TipoPisCofins, mov })
                .GroupBy(g => new { g.CodigoContribuicao, g.CST, g.Aliquota, g.TipoPisCofins })
                .Select(g => new { TipoPisCofins = g.Key.TipoPisCofins, g.Key.CodigoContribuicao, g.Key.CST, g.Key.Aliquota, BaseCalculo = g.Sum(x => x.mov.BaseCalculo), ReceitaBruta = g.Sum(x => x.mov.ReceitaBruta), Valor = g.Sum(x => x.mov.Valor), BaseQuantidade = 0.00m })
                .ToList();
            #region [Ralizar a apuração da contribuição "PIS" para os meses em que houver a apuração]
            // These fields are recreated on every call, so records from an earlier run are not
            // carried over.
            registroM200 = new MV_M200();
            registroM210 = new List<MV_M210>();
            registroM211 = new List<MV_M211>();
            registroM220 = new List<MV_M220>();
            // This ordering sets the order of the M210 records, which are grouped by code, then
            // CST, then rate.
            foreach (var item in apuracao.Where(x => x.TipoPisCofins == TipoPISCOFINS.PIS).OrderBy(x => x.CodigoContribuicao).ThenBy(x => x.CST).ThenBy(x => x.Aliquota))
            {
                decimal VL_EXC_BC_CUM_GERAL = 0;
                decimal VL_EXC_BC_CUM_ESPECIF = 0;
                // Base exclusions are looked up only when the nature field is "01"; otherwise both
                // exclusion values stay 0.
                if (_naturezaPessoaJuridica.Equals("01"))
                {
                    var exclusaoBase = RetornaExclusaoBase(ConversorHelper.Byte(item.CodigoContribuicao), _anoMes, TipoPISCOFINS.PIS);
                    if (exclusaoBase != null)
                    {
                        VL_EXC_BC_CUM_GERAL = exclusaoBase.ValorExclusaoGeral;
                        VL_EXC_BC_CUM_ESPECIF = exclusaoBase.ValorExclusaoEspecifico;
                    }
                }
                var ajustesContribuicao = RetornaAjustesContribuicao(ConversorHelper.Byte(item.CodigoContribuicao), _anoMes, TipoPISCOFINS.PIS);
                //Deduções da Contribuição do Período - DEDUÇÃO A REDUÇÃO DO IMPOSTO DEVIDO NO PERÍODO (3,4%% FOLHA) - TEM QUE SER UM SÓ VALOR PARA CONTRIBUIÇÃO
                decimal VL_AJUS_REDUC = ajustesContribuicao.Where(x => x.IndicadorAjuste == IndicadorAjusteEFDContribuicoes.Reducao).Select(x => x.Valor).FirstOrDefault();
                // FirstOrDefault keeps only the first adjustment of each indicator and yields 0
                // when there is none.
                decimal VL_AJUS_ACRES = ajustesContribuicao.Where(x => x.IndicadorAjuste == IndicadorAjusteEFDContribuicoes.Acrescimo).Select(x => x.Valor).FirstOrDefault();
                // Each call appends one M210 record to registroM210 for the current group.
                GravaRegistroM210(ref registroM210, item.CodigoContribuicao, item.Aliquota, item.BaseCalculo, item.Valor, item.BaseQuantidade, VL_EXC_BC_CUM_GERAL, VL_EXC_BC_CUM_ESPECIF, item.ReceitaBruta, VL_AJUS_REDUC, VL_AJUS_ACRES);
            }

            if (_naturezaPessoaJuridica.Equals("01"))
            {
                // This runs after the loop because the M211 records are derived from the completed
                // M210 list.
                GeraRegistroM211(ref registroM211, registroM210);
            }

            //M220
            GeraRegistrosM220(ref registroM220, apuracao.Select(x => byte.Parse(x.CodigoContribuicao)).Distinct().ToList(), TipoPISCOFINS.PIS);
            //M200
            totalContribuicaoPIS = GeraM200(ref registroM200, registroM210, totalCreditoPeriodoPIS, persiste);
            #endregion

            #region [Ralizar a apuração da contribuição "COFINS" para os meses em que houver a apuração]
            // The COFINS fields are reset in the same way as the PIS fields above.
            registroM600 = new MV_M600();
            registroM610 = new List<MV_M610>();
            registroM611 = new List<MV_M611>();
            registroM620 = new List<MV_M620>();
            // The COFINS groups follow the same order and steps as the PIS loop above, but they
            // write M610 records.
            foreach (var item in apuracao.Where(x => x.TipoPisCofins == TipoPISCOFINS.COFINS).OrderBy(x => x.CodigoContribuicao).ThenBy(x => x.CST).ThenBy(x => x.Aliquota))
            {
                decimal VL_EXC_BC_CUM_GERAL = 0;
                decimal VL_EXC_BC_CUM_ESPECIF = 0;
                // The exclusions are fetched only under the same nature condition as for PIS.
                if (_naturezaPessoaJuridica.Equals("01")) {
                    var exclusaoBase = RetornaExclusaoBase(ConversorHelper.Byte(item.CodigoContribuicao), _anoMes, TipoPISCOFINS.COFINS);
                    if (exclusaoBase != null)
                    {
                        VL_EXC_BC_CUM_GERAL = exclusaoBase.ValorExclusaoGeral;
                        VL_EXC_BC_CUM_ESPECIF = exclusaoBase.ValorExclusaoEspecifico;
                    }
                }
                var ajustesContribuicao = RetornaAjustesContribuicao(ConversorHelper.Byte(item.CodigoContribuicao), _anoMes, TipoPISCOFINS.COFINS);
                //Deduções da Contribuição do Período - DEDUÇÃO A REDUÇÃO DO IMPOSTO DEVIDO NO PERÍODO (3,4%% FOLHA) - TEM QUE SER UM SÓ VALOR PARA CONTRIBUIÇÃO
                decimal VL_AJUS_REDUC = ajustesContribuicao.Where(x => x.IndicadorAjuste == IndicadorAjusteEFDContribuicoes.Reducao).Select(x => x.Valor).FirstOrDefault();
                decimal VL_AJUS_ACRES = ajustesContribuicao.Where(x => x.IndicadorAjuste == IndicadorAjusteEFDContribuicoes.Acrescimo).Select(x => x.Valor).FirstOrDefault();
                // Each call appends one M610 record to registroM610.
                GravaRegistroM610(ref registroM610, item.CodigoContribuicao, item.Aliquota, item.BaseCalculo, item.Valor, item.BaseQuantidade, VL_EXC_BC_CUM_GERAL, VL_EXC_BC_CUM_ESPECIF, item.ReceitaBruta, VL_AJUS_REDUC, VL_AJUS_ACRES);
            }

            if (_naturezaPessoaJuridica.Equals("01"))
            {
                // As for M211, the M611 records need every M610 to be built first.
                GeraRegistroM611(ref registroM611, registroM610);
            }

            //M620
            GeraRegistrosM620(ref registroM620, apuracao.Select(x => byte.Parse(x.CodigoContribuicao)).Distinct().ToList(), TipoPISCOFINS.COFINS);
            //M600
            totalContribuicaoCOFINS = GeraM600(ref registroM600, registroM610, totalCreditoPeriodoCOFINS, persiste);
            #endregion
            // The records are attached only here, after both the PIS and COFINS blocks are fully
            // built.
            AtualizaApuracaoContribuicao();
        }

        /// <summary>
        /// Uses the record fields as the sources and links each detail to its children by
        /// contribution code.
        /// </summary>
        private void AtualizaApuracaoContribuicao()
        {
            _apuracao.M200 = registroM200;
            _apuracao.M200.M210.AddRange(registroM210);
            foreach (var item in _apuracao.M200.M210)
            {
                // A detail gets the first M211 whose code matches, or null when there is none, as
                // happens when no M211 was generated.
                item.M211 = registroM211.Where(x => x.CodigoContribuicao == item.CodigoContribuicao).FirstOrDefault();
                // Every M220 whose code matches is appended, so a code with several adjustments
                // gets all of them.
                item.M220.AddRange(registroM220.Where(x => x.CodigoContribuicao == item.CodigoContribuicao).ToList());
            }

            _apuracao.M600 = registroM600;
            // The COFINS block is linked the same way, with M610 details getting their M611 and
            // M620 records by code.
            _apuracao.M600.M610.AddRange(registroM610);
            foreach (var item in _apuracao.M600.M610)
            {
                item.M611 = registroM611.Where(x => x.CodigoContribuicao == item.CodigoContribuicao).FirstOrDefault();
                item.M620.AddRange(registroM620.Where(x => x.CodigoContribuicao == item.CodigoContribuicao).ToList());
            }
        }
    }
}
