using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using System.Reflection;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito
{
    public partial class GeraRegistroApuracao
    {
        /// <summary>
        /// Gera os registros referentes a controle de retencoes processadas e controle
        /// do saldo de creditos de fontes deretencao do periodo.
        /// </summary>
        private void GeraRegistroControleRetencoes<T>(List<T> registros, int anoMes, string indicadorNaturezaRetencao,
            decimal? valorRetencao, decimal? valorDeduzido, decimal? saldoRetencao)
        {
            // T must have a parameterless constructor and every property named below. GetProperty
            // returns null for a missing name, so the SetValue after it throws.
            var retencoes = (T)Activator.CreateInstance(typeof(T));

            // Turns yyyyMM into MMyyyy, e.g. 202403 becomes "032024". anoMes must have at least
            // six digits or Substring throws.
            var periodoReceita = string.Format("{0}{1}", anoMes.ToString().Substring(4, 2), anoMes.ToString().Substring(0, 4));

            var campoPropriedade = typeof(T).GetProperty("IND_NAT_RET");
            campoPropriedade.SetValue(retencoes, Convert.ChangeType(indicadorNaturezaRetencao, campoPropriedade.PropertyType));
            campoPropriedade = typeof(T).GetProperty("PR_REC_RET");
            campoPropriedade.SetValue(retencoes, Convert.ChangeType(periodoReceita, campoPropriedade.PropertyType));
            campoPropriedade = typeof(T).GetProperty("VL_RET_APU");
            campoPropriedade.SetValue(retencoes, Convert.ChangeType(valorRetencao, campoPropriedade.PropertyType));
            campoPropriedade = typeof(T).GetProperty("VL_RET_DED");
            campoPropriedade.SetValue(retencoes, Convert.ChangeType(valorDeduzido, campoPropriedade.PropertyType));
            campoPropriedade = typeof(T).GetProperty("VL_RET_PER");
            // Amounts used in the period and offset through DCOMP are always recorded as zero
            // here. Only the calculated, deducted and balance amounts come from the caller.
            campoPropriedade.SetValue(retencoes, Convert.ChangeType(0, campoPropriedade.PropertyType));
            campoPropriedade = typeof(T).GetProperty("VL_RET_DCOMP");
            campoPropriedade.SetValue(retencoes, Convert.ChangeType(0, campoPropriedade.PropertyType));
            campoPropriedade = typeof(T).GetProperty("SLD_RET");
            campoPropriedade.SetValue(retencoes, Convert.ChangeType(saldoRetencao, campoPropriedade.PropertyType));

            registros.Add(retencoes);
        }

        /// <summary>
        /// Retorna o mês/ano anterior
        /// </summary>
        public int RetornaMesAnoAnterior(string anomes)
        {
            // The month is everything after position 4, and the year is the first four characters.
            // Input is expected as yyyyMM.
            string mes = ConversorHelper.Int(TextoHelper.Substring(anomes, 4)).ToString();
            int ano = ConversorHelper.Int(TextoHelper.Substring(anomes, 0, 4));
            // January rolls back to December of the year before, e.g. "202401" gives 202312. Any
            // other month just drops by one, e.g. "202405" gives 202404.
            if (ConversorHelper.Int(mes) == 1)
            {
                mes = "12";
                ano--;
            }
            else
                mes = (ConversorHelper.Int(mes) - 1).ToString();

            // Year and zero-padded month are joined as text and then parsed, so the result is a
            // yyyyMM integer.
            return ConversorHelper.Int(ano + ConversorHelper.Int(mes).ToString("00"));
        }

        /// <summary>
        /// Fills the child debit record from the parent's amount to be paid. Mixed and
        /// other-condition regimes use the non-cumulative amount with field tag "08". Every other
        /// regime uses the cumulative amount with tag "12".
        /// </summary>
        private void GeraM205M605<T1, T2>(T1 registro, T2 registroFilho)
        {
            Type tipoTornaGCN = registro.GetType();
            var propriedadesTornaGCN = tipoTornaGCN.GetProperties();

            string campoTag = string.Empty;
            decimal valorMovimento;
            PropertyInfo campoPropriedade;
            if (_regimeApuracaoContribuicao == RegimeApuracaoContribuicoes.EscrituracaoRegimesNaoCumulativoCumulativo ||
                _regimeApuracaoContribuicao == RegimeApuracaoContribuicoes.EscrituracaoExclusivamenteNaoCumulativo)
            {
                campoPropriedade = tipoTornaGCN.GetProperty("VL_CONT_NC_REC");
                valorMovimento = ConversorHelper.Decimal(tipoTornaGCN.GetProperty(campoPropriedade.Name).GetValue(registro));
                campoTag = "08";
            }
            else
            {
                campoPropriedade = tipoTornaGCN.GetProperty("VL_CONT_CUM_REC");
                valorMovimento = ConversorHelper.Decimal(tipoTornaGCN.GetProperty(campoPropriedade.Name).GetValue(registro));
                campoTag = "12";
            }

            // The child is only written when there is a positive amount. With zero or a negative
            // amount it is left exactly as it came in.
            if (valorMovimento > 0)
            {
                tipoTornaGCN = registroFilho.GetType();
                propriedadesTornaGCN = tipoTornaGCN.GetProperties();

                campoPropriedade = tipoTornaGCN.GetProperty("NUM_CAMPO");
                campoPropriedade.SetValue(registroFilho, Convert.ChangeType(campoTag, campoPropriedade.PropertyType));
                campoPropriedade = tipoTornaGCN.GetProperty("VL_DEBITO");
                campoPropriedade.SetValue(registroFilho, Convert.ChangeType(valorMovimento, campoPropriedade.PropertyType));
            }
        }

        /// <summary>
        /// Ajusta valores dos creditos, visto que podera haver creditos disponiveis maior que valores
        /// de contribuicao. Ajusta em todos os creditos feitos no periodo se esses forem maiores que os
        /// valores de contribuicao. Regra de negocio: 1) descontar do credito do proprio mes, 2) credito gerado 
        /// em outros meses anteriores.
        /// </summary>
        private void AjustaCreditosPISCOFINS(decimal totalContribuicaoPIS, decimal totalCreditoPeriodoPIS,
             decimal totalContribuicaoCOFINS, decimal totalCreditoPeriodoCOFINS)
        {
            //Ajusta M100/M200 (PIS/PASEP)
            AjustaCreditos<MV_M100, MV_M200>(_apuracao.M100.ToList(), totalContribuicaoPIS, totalCreditoPeriodoPIS, _apuracao.M200);
            //Ajusta M500/M600 (COFINS)
            AjustaCreditos<MV_M500, MV_M600>(_apuracao.M500.ToList(), totalContribuicaoCOFINS, totalCreditoPeriodoCOFINS, _apuracao.M600);
        }

        /// <summary>
        /// Realiza os ajustes nos creditos apurados
        /// </summary>
        private void AjustaCreditos<TCredito, TContribuicao>(List<TCredito> creditos, decimal totalContribuicao,
            decimal totalCredito, TContribuicao contribuicao)
        {
            // The kind is detected from the list's type name. Only a list of MV_M500 counts as
            // COFINS, and anything else is treated as PIS.
            TipoPISCOFINS tipo = TipoPISCOFINS.PIS;
            if (creditos.GetType().ToString().Contains("MV_M500"))
                tipo = TipoPISCOFINS.COFINS;

            // Credits are only rewritten when they exceed the contribution. If they do not, the
            // records stay as they are, but the totals on the contribution record are still
            // recalculated at the end.
            decimal resultadoCreditoApurado = totalCredito - totalContribuicao;
            // Passed by ref through every credit, so it carries the contribution still left to
            // cover from one credit to the next. The list order therefore decides which credits
            // are used first.
            decimal valorApurar = totalContribuicao;
            if (resultadoCreditoApurado > 0)
            {
                // Some contribution is owed, so each credit is offset against what remains.
                if (totalContribuicao > 0)
                {
                    foreach (TCredito registroCredito in creditos)
                    {
                        Type tipoRegistro = registroCredito.GetType();
                        var propriedadesRegistro = tipoRegistro.GetProperties();

                        //Codigo do credito
                        PropertyInfo campoPropriedade = tipoRegistro.GetProperty("COD_CRED");
                        int codigoCreditoApurado = ConversorHelper.Int(tipoRegistro.GetProperty(campoPropriedade.Name).GetValue(registroCredito));
                        //Valor disponivel
                        campoPropriedade = tipoRegistro.GetProperty("VL_CRED_DISP");
                        decimal valorCreditoDisponivel = ConversorHelper.Decimal(tipoRegistro.GetProperty(campoPropriedade.Name).GetValue(registroCredito));
                        //Credito utilizado
                        campoPropriedade = tipoRegistro.GetProperty("VL_CRED_DESC");
                        decimal valorCreditoUtilizado = ConversorHelper.Decimal(tipoRegistro.GetProperty(campoPropriedade.Name).GetValue(registroCredito));
                        //Indicador de utilizacao
                        campoPropriedade = tipoRegistro.GetProperty("IND_DESC_CRED");
                        //Saldo de credito apurar
                        PropertyInfo campoPropriedadeSaldo = tipoRegistro.GetProperty("SLD_CRED");
                        decimal totalApurado = 0;
                        decimal saldoCredito = 0;
                        // Partial use is only the starting value. The call below may replace it,
                        // along with the used amount and the balance.
                        GeraRegistroApuracao.IndicadorUtilizacaoCredito indicadorUtilizacao = IndicadorUtilizacaoCredito.UtilizacaoParcial;

                        AjustaCreditoUtilizado(codigoCreditoApurado, ref valorApurar, ref valorCreditoDisponivel, ref valorCreditoUtilizado, ref saldoCredito, ref totalApurado, ref indicadorUtilizacao);

                        // campoPropriedade still points at IND_DESC_CRED here. It has to be
                        // written before the variable is reused for VL_CRED_DESC.
                        campoPropriedade.SetValue(registroCredito, Convert.ChangeType(indicadorUtilizacao, campoPropriedade.PropertyType));
                        campoPropriedade = tipoRegistro.GetProperty("VL_CRED_DESC");
                        campoPropriedade.SetValue(registroCredito, Convert.ChangeType(totalApurado, campoPropriedade.PropertyType));
                        campoPropriedadeSaldo.SetValue(registroCredito, Convert.ChangeType(saldoCredito, campoPropriedadeSaldo.PropertyType));

                        if (_atualizarSaldos)
                        {
                            // Sends the available and used amounts as the call above left them,
                            // not as they were read from the record.
                            AtualizaSaldosPISCOFINS(_anoMes, codigoCreditoApurado, valorCreditoDisponivel,
                                valorCreditoUtilizado, tipo);
                        }
                    }
                }
                else
                {
                    // Nothing is owed, so no credit is used. Each credit with an available amount
                    // keeps all of it as balance.
                    foreach (TCredito registroCredito in creditos)
                    {
                        Type tipoRegistro = registroCredito.GetType();
                        var propriedadesRegistro = tipoRegistro.GetProperties();

                        //Codigo do credito
                        PropertyInfo campoPropriedade = tipoRegistro.GetProperty("COD_CRED");
                        object codigoCreditoApurado = tipoRegistro.GetProperty(campoPropriedade.Name).GetValue(registroCredito);
                        //Valor disponivel
                        campoPropriedade = tipoRegistro.GetProperty("VL_CRED_DISP");
                        decimal valorCreditoDisponivel = ConversorHelper.Decimal(tipoRegistro.GetProperty(campoPropriedade.Name).GetValue(registroCredito));
                        //Credito utilizado
                        campoPropriedade = tipoRegistro.GetProperty("VL_CRED_DESC");
                        decimal valorCreditoUtilizado = ConversorHelper.Decimal(tipoRegistro.GetProperty(campoPropriedade.Name).GetValue(registroCredito));
                        //Saldo de credito apurar
                        PropertyInfo campoPropriedadeSaldo = tipoRegistro.GetProperty("SLD_CRED");
                        //Indicador de utilizacao
                        campoPropriedade = tipoRegistro.GetProperty("IND_DESC_CRED");

                        // Credits with zero or negative availability are skipped and keep their
                        // original values.
                        if (valorCreditoDisponivel > 0)
                        {
                            // campoPropriedade still refers to IND_DESC_CRED at this point.
                            campoPropriedade.SetValue(registroCredito, Convert.ChangeType(IndicadorUtilizacaoCredito.UtilizacaoParcial, campoPropriedade.PropertyType));
                            campoPropriedade = tipoRegistro.GetProperty("VL_CRED_DESC");
                            campoPropriedade.SetValue(registroCredito, Convert.ChangeType(0, campoPropriedade.PropertyType));
                            campoPropriedadeSaldo.SetValue(registroCredito, Convert.ChangeType(valorCreditoDisponivel, campoPropriedadeSaldo.PropertyType));

                            if (_atualizarSaldos)
                            {
                                AtualizaSaldosPISCOFINS(_anoMes, ConversorHelper.Int(codigoCreditoApurado), valorCreditoDisponivel,
                                    0, tipo);
                            }
                        }
                    }
                }
            }

            //Ajusta o valor total de creditos apurados no resultado da apuracao
            AjustaSaldosApuracao<TCredito, TContribuicao>(creditos, contribuicao);
        }

        /// <summary>
        /// Ajusta o valor total dos creditos na contribuicao
        /// </summary>
        /// <typeparam name="TCredito">Credito</typeparam>
        /// <typeparam name="TContribuicao">Contribuicao</typeparam>
        /// <param name="creditos">Registros de creditos</param>
        /// <param name="contribuicao">Registro da contribuicao</param>
        private void AjustaSaldosApuracao<TCredito, TContribuicao>(List<TCredito> creditos, TContribuicao contribuicao)
        {
            TipoPISCOFINS tipo = TipoPISCOFINS.PIS;
            if (creditos.GetType().ToString().Contains("MV_M500"))
                tipo = TipoPISCOFINS.COFINS;

            //Ajusta creditos em apuracao
            decimal totalApurado = creditos.Sum(elemento => (decimal)elemento.GetType().GetProperty("VL_CRED_DESC").GetValue(elemento));
            // The used total is the sum of VL_CRED_DESC after the adjustment above. The cast needs
            // every record to hold a non-null decimal there.
            decimal contribuicaoApurada = 0, retencaoApurada = 0;

            Type registroApuracaoContribuicao = contribuicao.GetType();

            var totalContribuicaoNaoCumulativo = ConversorHelper.Decimal(registroApuracaoContribuicao.GetProperty("VL_TOT_CONT_NC_PER").GetValue(contribuicao));
            var totalContribuicaoCumulativo = ConversorHelper.Decimal(registroApuracaoContribuicao.GetProperty("VL_TOT_CONT_CUM_PER").GetValue(contribuicao));
            var totalReducaoNaoCumulativo = ConversorHelper.Decimal(registroApuracaoContribuicao.GetProperty("VL_RET_NC").GetValue(contribuicao));
            var totalReducaoCumulativo = ConversorHelper.Decimal(registroApuracaoContribuicao.GetProperty("VL_RET_CUM").GetValue(contribuicao));
            
            // The mixed and the non-cumulative regimes read the non-cumulative totals, as
            // GeraM205M605 does. The cumulative regime reads the cumulative ones.
            bool regimeNaoCumulativo = _regimeApuracaoContribuicao == RegimeApuracaoContribuicoes.EscrituracaoRegimesNaoCumulativoCumulativo ||
                _regimeApuracaoContribuicao == RegimeApuracaoContribuicoes.EscrituracaoExclusivamenteNaoCumulativo;
            if (regimeNaoCumulativo)
            {
                contribuicaoApurada = totalContribuicaoNaoCumulativo;
                retencaoApurada = totalReducaoNaoCumulativo;
            }
            else
            {
                contribuicaoApurada = totalContribuicaoCumulativo;
                retencaoApurada = totalReducaoCumulativo;
            }

            /*
             Valor da contribuição da contribuição líquido dos demais ajustes. 
             Resultado do campo 04 quando menor ou igual a zero. 
             No caso de saldo que comporte somente a dedução de crédito sem geração de saldo, 
             por falta de movimento tributado, o valor do campo 04 igual ao resultado do campo 04 menos o valor acumulado de desconto de 
             crédito referente ao somatório dos registros M110 ou M510, saldo menor ou igual a zero. 
             Quando o resultado do campo 04 for maior que zero, deverá ser transcrita a informação resultado do campo 04 menos o campo 14. 
             Nos casos em que o resultado no campo 04 menos o campo 14 menos o campo 15 for maior que zero, 
             observa-se maior valor a recolher, referente à compensação de valores indevidamente considerados em DCOMP que não tenham sido objeto de 
             homologação pela RFB (e-Fisco) até o fechamento do PAF.
            */
            decimal valorContribuicaoApurada = contribuicaoApurada - totalApurado;

            PropertyInfo campoPropriedade = registroApuracaoContribuicao.GetProperty("VL_TOT_CRED_DESC");
            // The credit total is only stored under the mixed and the non-cumulative regimes and is
            // stored as zero otherwise. It is still subtracted from the contribution in both cases.
            if (regimeNaoCumulativo)
            {
                campoPropriedade.SetValue(contribuicao, Convert.ChangeType(totalApurado, campoPropriedade.PropertyType));                
            }
            else
            {
                campoPropriedade.SetValue(contribuicao, Convert.ChangeType(0, campoPropriedade.PropertyType));
            }

            //Ajusta saldo de creditos de periodos anteriores
            decimal totalCreditoAnterior = RetornaSaldoAnterior(valorContribuicaoApurada - retencaoApurada, totalApurado, tipo);
            // The previous-period lookup gets what is still owed after this period's credits and
            // withholdings.
            campoPropriedade = registroApuracaoContribuicao.GetProperty("VL_TOT_CRED_DESC_ANT");
            campoPropriedade.SetValue(contribuicao, Convert.ChangeType(totalCreditoAnterior, campoPropriedade.PropertyType));

            // A result of zero or less leaves the contribution unchanged. E.g. contribution 1000,
            // credits used 600 and withholding 100 send 300. If 300 comes back, the value falls to
            // 100.
            if (totalCreditoAnterior > 0)
                valorContribuicaoApurada = valorContribuicaoApurada - totalCreditoAnterior;

            //Ajusta registro de ajustes a deduzir
            if (regimeNaoCumulativo)
            {
                campoPropriedade = registroApuracaoContribuicao.GetProperty("VL_TOT_CONT_NC_DEV");
                campoPropriedade.SetValue(contribuicao, Convert.ChangeType(valorContribuicaoApurada, campoPropriedade.PropertyType));

                // Withholding is taken off only when writing the amounts to pay.
                // VL_TOT_CONT_NC_DEV above keeps the value before withholding. In the example that
                // is 100 owed and 0 to pay.
                campoPropriedade = registroApuracaoContribuicao.GetProperty("VL_CONT_NC_REC");
                campoPropriedade.SetValue(contribuicao, Convert.ChangeType(valorContribuicaoApurada - retencaoApurada, campoPropriedade.PropertyType));
            }
            else
            {
                campoPropriedade = registroApuracaoContribuicao.GetProperty("VL_CONT_CUM_REC");
                campoPropriedade.SetValue(contribuicao, Convert.ChangeType(valorContribuicaoApurada - retencaoApurada, campoPropriedade.PropertyType));
            }

            //Ajusta valor total a descontar
            campoPropriedade = registroApuracaoContribuicao.GetProperty("VL_TOT_CONT_REC");
            // The overall amount to pay repeats the regime amount written just above.
            campoPropriedade.SetValue(contribuicao, Convert.ChangeType(valorContribuicaoApurada - retencaoApurada, campoPropriedade.PropertyType));
        }
    }
}
