using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.Remessa.Caixa.Layouts;
using Jalritor.Boleto.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using System;

namespace Jalritor.Boleto.Cobranca.Remessa.Caixa
{

    public class Caixa
    {
        /// <summary>
        /// Método de geração de Caixa CNAB240
        /// </summary>
        /// <param name="remessaBoleto"></param>
        /// <returns></returns>
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_240:

                    // The variant is chosen from the first slip only; an empty list throws, and
                    // any other variant falls through to an empty file.
                    if (remessaBoleto.Boletos[0].CaixaLayout == CaixaLayout.SIGCB)
                        return new CNAB240_SIGCB(remessaBoleto).Gerar();
                    else if (remessaBoleto.Boletos[0].CaixaLayout == CaixaLayout.SICOB)
                        return new CNAB240_SICOB(remessaBoleto).Gerar();
                    break;
            }
            return new MV_Arquivo();
        }


        /// <summary>
        /// Método para gerar o dígito verificador do nosso número - CAIXA.
        /// </summary>
        /// <param name="numero"></param>
        /// <returns></returns>
        public String DVNossoNumero(string numero)
        {
            // Pesos
            int peso = 2;
            int soma = 0;
            //Fazendo multiplicacao do numero passado por seu Peso em Ordem Invertida
            for (int i = numero.Length - 1; i >= 0; i--)
            {
                // Each character goes through ConversorHelper.Int, so what a non-digit contributes
                // depends on that helper.
                soma += ConversorHelper.Int(numero.Substring(i, 1)) * peso;
                peso = peso >= 9 ? 2 : peso + 1;
            }
            //pegando o Resto da divisao pelo Modulo de 11
            int resto = soma % 11;
            //Subtraindo 11 do Resto encontrado na divisao pelo Modulo de 11
            resto = 11 - resto;
            //Se o valor encontrado for maior que 9 sera atribuido o digito 0
            if (resto > 9)
            {
                return "0";
            }
            else
            {
                //Se o valor encontrado for diferente de 0 sera mantido
                return resto.ToString();
            }
        }
    }
}
