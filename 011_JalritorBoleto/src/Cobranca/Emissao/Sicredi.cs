/*
 * Builds the SICREDI boleto in place: it adds payment instructions to the message, works out the
 * nosso número, and uses it to build the campo livre, the barcode and the linha digitável.
 * GerarBoleto drives the whole flow and writes its results back onto the same MV_Boleto through
 * ref. NossoNumero must run before the campo livre is built, because the campo livre embeds the
 * finished nine-character nosso número. LinhaDigitavel receives the 43-character barcode before
 * its check digit is inserted and computes that digit on its own.
 */
using System;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Evvavex.Util;

namespace Jalritor.Boleto.Cobranca.Emissao
{
    class Sicredi
    {
        /// <summary>
        /// Gerar Boleto SICREDI
        /// </summary>
        public void GerarBoleto(ref MV_Boleto boleto)
        {
            #region [ Instruções ]
            // Each switch below adds at most one newline-terminated line, and codes not listed in
            // a switch add nothing.
            string instrucoes = string.Empty;

            switch (boleto.CodigoProtesto)
            {
                case 1:
                    instrucoes += string.Format("Protestar no {0}º dia corrido após o vencimento{1}", boleto.NumeroDiasProtesto, Environment.NewLine);
                    break;
                case 3:
                    instrucoes += string.Format("Não protestar{0}", Environment.NewLine);
                    break;
            }

            switch (boleto.CodigoJurosMora)
            {
                case 1:
                    // Code 1 turns the percentage into a daily amount, e.g. Valor 200 and
                    // JurosMora 1 give 2 per day, while code 2 prints the percentage itself.
                    instrucoes += string.Format("Juros de mora de R$ {0} por dia de atraso{1}", FormatHelper.Valor(((boleto.Valor * boleto.JurosMora) / 100), 2, 2), Environment.NewLine);
                    break;
                case 2:
                    instrucoes += string.Format("Juros de mora de {0}% por mes de atraso{1}", FormatHelper.Valor(boleto.JurosMora, 2, 2), Environment.NewLine);
                    break;
                case 3:
                    instrucoes += string.Format("Não cobrar juros{0}", Environment.NewLine);
                    break;
            }

            switch (boleto.CodigoDesconto)
            {
                case 1:
                    instrucoes += string.Format("Desconto de R$ {0} até a data de vencimento.{1}", FormatHelper.Valor((boleto.Valor * boleto.DescontoAntecipacao) / 100, 2, 2), Environment.NewLine);
                    break;
                case 2:
                    instrucoes += string.Format("Desconto de {0}% até a data de vencimento.{1}", FormatHelper.Valor(boleto.DescontoPontualidadePercentual, 2, 2), Environment.NewLine);
                    break;
                case 3:
                    // Code 3 spreads the monthly percentage over 30 days, e.g. Valor 300 at 10%
                    // gives 30 / 30 = 1 per day.
                    instrucoes += string.Format("Desconto antecipação de R$ {0} por dia.{1}", FormatHelper.Valor((boleto.Valor * boleto.DescontoPontualidadePercentual / 100) / 30, 2, 2), Environment.NewLine);
                    break;
            }

            if (boleto.Multa > 0)
                instrucoes += string.Format("Multa por atraso {0}%{1}", FormatHelper.Valor(boleto.Multa, 2, 2), Environment.NewLine);

            // Trim removes the leading space when Mensagem is empty and the trailing newline left
            // by the last instruction.
            boleto.Mensagem = string.Format("{0} {1}", boleto.Mensagem, instrucoes).Trim();
            #endregion

            #region [ Nosso Número: AA999999X ]

            NossoNumero(ref boleto);

            // Campo livre layout is 1 + 1 + nine-digit nosso número + agency (4) + posto (2) +
            // cedente (5) + 1 + 0, giving 24 digits before the check digit.
            string campoLivre = string.Empty;
            campoLivre += "1";
            campoLivre += "1";
            campoLivre += boleto.NossoNumero.PadLeft(9, '0');
            campoLivre += string.Format("{0:0000}", ConversorHelper.Int(boleto.Agencia));//4
            campoLivre += string.Format("{0:00}", ConversorHelper.Int(boleto.Posto));//2
            campoLivre += string.Format("{0:00000}", ConversorHelper.Int(boleto.CodigoCedente));//5
            campoLivre += "1";
            campoLivre += "0";

            // The appended module 11 digit brings the campo livre to the 25 positions that the
            // linha digitável slices.
            campoLivre += new DV_Modulo_11().CampoLivre_Sicredi(campoLivre);
            #endregion

            #region [ Código de Barras ]
            string codigoBarras = string.Empty;
            codigoBarras = string.Format("{0:000}", boleto.NumeroBanco);
            codigoBarras += "9"; //Moeda 
            codigoBarras = string.Format("{0}", codigoBarras);

            // Bank (3) + currency (1) + due-date factor (4) + value (10) + campo livre (25) gives
            // 43 characters here.
            codigoBarras += string.Format("{0:0000}", FatorVencimentoHelper.Valor(boleto.DataVencimento));
            // The value goes in cents, zero-padded to ten digits, e.g. 150.75 becomes 0000015075.
            codigoBarras += string.Format("{0:0000000000}", boleto.Valor * 100);
            codigoBarras += campoLivre;

            // The barcode is still 43 characters at this point, without its check digit.
            LinhaDigitavel(ref boleto, codigoBarras, campoLivre);
            int digitoCodigoBarras = new DV_Modulo_11().CodigoBarras(codigoBarras);
            // The general check digit is inserted at index 4, right after bank and currency,
            // making 44 characters.
            codigoBarras = string.Format("{0}{1}{2}", codigoBarras.Substring(0, 4), digitoCodigoBarras, codigoBarras.Substring(4));

            boleto.CodigoBarras = codigoBarras;

            #endregion
        }


        /// <summary>
        /// Nosso Número SICREDI
        /// </summary>
        private void NossoNumero(ref MV_Boleto boleto)
        {
            // A six-character value is taken as already carrying its type prefix. Any other length
            // is normalised to five digits and prefixed with 2, e.g. "123" becomes "00123" and
            // then "200123".
            if (boleto.NossoNumero.Length != 6)
            {
                boleto.NossoNumero = string.Format("{0:00000}", ConversorHelper.Int(boleto.NossoNumero)); // 5 dígitos
                boleto.NossoNumero = string.Format("{0}{1}", "2", boleto.NossoNumero); // Adiciona o tipo do nosso número
            }

            // O cálculo do DV usa a data de emissão do boleto e não de vencimento igual
            // no caso de outros bancos, EX: Bradesco
            boleto.NossoNumero = string.Format("{0}{1}"
                , boleto.DataDocumento.Year.ToString().Substring(2, 2)
                , boleto.NossoNumero);

            // Para a validacão do Nosso Número deve considerar a Agência e o Posto
            boleto.NossoNumero += new DV_Modulo_11()
                .NossoNumero_Sicredi(boleto.NossoNumero
                    , boleto.Agencia.PadLeft(4, '0') // Completa o campo com zeros a esquerda
                    , boleto.Posto.PadLeft(2, '0') // Completa o campo com zeros a esquerda
                    , boleto.CodigoCedente.PadLeft(5, '0')); // Completa o campo com zeros a esquerda
        }

        /// <summary>
        /// Builds the three fields from the 25-character campo livre, each with its own module 10
        /// digit. It then appends the barcode check digit, due-date factor and value.
        /// </summary>
        private void LinhaDigitavel(ref MV_Boleto boleto, string codigoBarras, string campoLivre)
        {
            // Calcula o Dígito Verificar do Código de Barras
            int digitoCodigoBarras = new DV_Modulo_11().CodigoBarras(codigoBarras);

            // Field 1 is bank + currency + the first five campo livre digits, nine digits before
            // its check digit.
            string campo1 = string.Format("{0:000}", boleto.NumeroBanco) + "9" + campoLivre.Substring(0, 5);
            string campo2 = campoLivre.Substring(5, 10);
            string campo3 = campoLivre.Substring(15, 10);

            int digitoCampo1 = new DV_Modulo_10().LinhaDigitavel(campo1);
            int digitoCampo2 = new DV_Modulo_10().LinhaDigitavel(campo2);
            int digitoCampo3 = new DV_Modulo_10().LinhaDigitavel(campo3);

            // Formata os campos com pontos e espaços
            campo1 = string.Format("{0}.{1}", (campo1 + digitoCampo1).Substring(0, 5), (campo1 + digitoCampo1).Substring((campo1 + digitoCampo1).Length - 5));
            // Fields 2 and 3 have eleven digits with their check digit, so they split as 5 + 6.
            // Field 1 has ten and splits as 5 + 5.
            campo2 = string.Format("{0}.{1}", (campo2 + digitoCampo2).Substring(0, 5), (campo2 + digitoCampo2).Substring((campo2 + digitoCampo2).Length - 6));
            campo3 = string.Format("{0}.{1}", (campo3 + digitoCampo3).Substring(0, 5), (campo3 + digitoCampo3).Substring((campo3 + digitoCampo3).Length - 6));

            #region [Final da Linha Digitável: D FFFF VVVVVVVVVV]

            // Ends as "D FFFF VVVVVVVVVV" with no space between factor and value, matching the
            // barcode's own factor and value digits.
            boleto.LinhaDigitavel = string.Format("{0} {1} {2} {3} {4}{5}",
                campo1,
                campo2,
                campo3,
                digitoCodigoBarras,
                string.Format("{0:0000}", FatorVencimentoHelper.Valor(boleto.DataVencimento)),
                string.Format("{0:0000000000}", boleto.Valor * 100));
            #endregion
        }
    }
}
