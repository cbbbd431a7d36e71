/*
 * Choice of DIFAL formula, each member carrying a description and an InformacaoAdicional text that
 * spells out the steps, with <br> tags between them.
 */
using Jalritor.Util.Mensagens;
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum TipoCalculoDIFAL
    {
        /// <summary>
        /// Example: for an operation of 1000 at 18% internal and 12% interstate rates, 1000 x (0.18
        /// - 0.12) gives a DIFAL of 60.
        /// </summary>
        [Description("Por Fora/Base Única")]
        [InformacaoAdicional("A opção por Fora/Base Única irá aplicar o cálculo: (Difal = Valor da Operação x (Alíquota Interna - Alíquota interestadual))")]
        PorForaBaseUnica = 1,

        /// <summary>
        /// Same example: the interstate ICMS is 120, base 1 is 880, base 2 is 880 / 0.82 = 1073.17,
        /// the internal ICMS is 193.17, and the DIFAL is 73.17.
        /// </summary>
        [Description("Por Dentro/Base Dupla")]
        [InformacaoAdicional("Opção por Dentro/Base Dupla irá aplicar o cálculo:<br> Passo 1: ICMS Interestadual = Valor da Operação x Alíquota Interestadual.<br> Passo 2: Base de Cálculo 1 = Valor da Operação - ICMS Interestadual.<br> Passo 3: Base de Cálculo 2 = Base de Cálculo 1 / (1 - Alíquota Interna).<br> Passo 4: ICMS interno= (Base de Cálculo 2 x Alíquota Interna).<br> Passo 5: Difal = ICMS Interno - ICMS interestadual.")]
        PorDentroBaseDupla = 2,

        [Description("Portaria Sefaz N° 367/2016 (SE)")]
        [InformacaoAdicional("A opção Portaria Sefaz N° 367/2016 (SE) irá aplicar o cálculo:<br> Passo 1: Base de Cálculo 1 = Valor da Operação + IPI<br> Passo 2: Base de Cálculo 2 = 100 - (Alíquota interna + Aliquota FCP – alíquota interestadual) / 100<br> Passo 3: Base Difal = Base de Cálculo 1 / Base de Cálculo 2<br> Passo 4: Difal = Base Difal x(Alíquota Interna - Alíquota Interestadual)")]
        PortariaSefazSE = 3
    }
}
