/*
 * Builds the message text, nosso número, digitable line and barcode for one bank and writes each
 * result back into the passed MV_Boleto. GerarBoleto first appends message lines driven by the
 * protest, interest, discount and fine fields. It then calls NossoNumero to rewrite
 * boleto.NossoNumero with the Convenio prefix and shapes the result into a 25-character free
 * field. From that field it builds a 43-character barcode body out of bank code, the constant 9,
 * due factor and amount. LinhaDigitavel runs on that body before its check digit is inserted at
 * index 4, so both compute the same modulo-11 digit from the same string.
 */
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Evvavex.Util;
using System;

namespace Jalritor.Boleto.Cobranca.Emissao
{
    class BancodoBrasil
    {
        /// <summary>
        /// Overwrites Mensagem, NossoNumero, LinhaDigitavel and CodigoBarras on the passed boleto.
        /// Because the computed lines are appended to the existing Mensagem, running it twice on
        /// one boleto repeats them.
        /// </summary>
        public void GerarBoleto(ref Entidades.MV_Boleto boleto)
        {
            string mensagemCalculada = string.Empty;

            #region Regras para mensagem no corpo do boleto.
            // Code 1 counts calendar days and code 2 business days; any other code adds no protest
            // line.
            switch (boleto.CodigoProtesto)
            {
                case 1:
                    mensagemCalculada += string.Format("Protestar no {0}º dia corrido após o vencimento{1}", boleto.NumeroDiasProtesto, Environment.NewLine);
                    break;
                case 2:
                    mensagemCalculada += string.Format("Protestar no {0}º dia útil após o vencimento{1}", boleto.NumeroDiasProtesto, Environment.NewLine);
                    break;
            }

            switch (boleto.CodigoJurosMora)
            {
                case 1:
                    // Code 1 turns the rate into a daily amount, so Valor 200.00 with JurosMora 1
                    // gives 2.00 per day. Code 2 prints the rate itself as a monthly percentage.
                    mensagemCalculada += string.Format("Juros de mora de R$ {0} por dia de atraso{1}", (boleto.Valor * boleto.JurosMora / 100).Valor(), Environment.NewLine);
                    break;
                case 2:
                    mensagemCalculada += string.Format("Juros de mora de {0}% por mes de atraso{1}", boleto.JurosMora.Valor(), Environment.NewLine);
                    break;
                case 3:
                    mensagemCalculada += string.Format("Não cobrar juros{0}", Environment.NewLine);
                    break;
            }

            switch (boleto.CodigoDesconto)
            {
                case 5:
                    mensagemCalculada += string.Format("Desconto antecipação de {0}% a.m.{1}", boleto.DescontoAntecipacao.Valor(), Environment.NewLine);
                    break;
            }

            if (boleto.Multa > 0)
                mensagemCalculada += string.Format("Multa por atraso {0}%{1}", boleto.Multa.Valor(), Environment.NewLine);
            #endregion

            // The existing Mensagem comes first. Trim drops the joining space when Mensagem is
            // empty and removes the trailing newline of the last computed line.
            boleto.Mensagem = string.Format("{0} {1}", boleto.Mensagem, mensagemCalculada).Trim();

            // Must run before the switch below, which branches on the length NossoNumero has after
            // this call.
            NossoNumero(ref boleto);

            string nossoNumero = string.Empty;
            // The 12-character form drops its last character, the digit NossoNumero appended. Both
            // branches give 25 characters when Agencia has 4 digits (11 + 4 + 8 + 2, or 6 zeros +
            // 17 + 2). Carteira needs at least 2 characters, and any other length throws.
            switch (boleto.NossoNumero.Trim().Length)
            {
                case 12:
                    nossoNumero = String.Join("", boleto.NossoNumero.Substring(0, 11), boleto.Agencia, string.Format("{0:00000000}", boleto.CodigoCedente.Int()), boleto.Carteira.Substring(0, 2));
                    break;
                case 17:
                    nossoNumero = string.Format("000000{0}{1}", boleto.NossoNumero.Substring(0, 17), boleto.Carteira.Substring(0, 2));
                    break;
                default:
                    throw new Exception(string.Format("Campo Nosso Número não formado corretamente.[{0}]", boleto.NossoNumero));
            }

            string campoLivre = String.Empty;
            // Código do Banco
            campoLivre = string.Format("{0:000}", boleto.NumeroBanco);
            // 9 - Constante
            campoLivre += "9";

            campoLivre = campoLivre ?? "";

            // The due factor takes 4 digits and the amount in cents takes 10, so Valor 150.75
            // becomes 0000015075. With the 25-character nosso número the body totals 3 + 1 + 4 +
            // 10 + 25 = 43 characters.
            campoLivre += string.Format("{0:0000}", FatorVencimentoHelper.Valor(boleto.DataVencimento));
            // Valor do documento com 10 caracteres
            campoLivre += string.Format("{0:0000000000}", boleto.Valor * 100);
            campoLivre += nossoNumero;

            // Receives the 43-character body without its check digit, plus the 25-character free
            // field, which LinhaDigitavel slices at offsets 0, 5 and 15.
            LinhaDigitavel(ref boleto, campoLivre, nossoNumero);

            int dvCodigoBarras = new DV_Modulo_11().CodigoBarras(campoLivre);
            // Inserting the modulo-11 digit at index 4, after the bank code and the 9, gives the
            // 44-character barcode.
            campoLivre = string.Format("{0}{1}{2}", campoLivre.Substring(0, 4), dvCodigoBarras, campoLivre.Substring(4));

            boleto.CodigoBarras = campoLivre;
        }

        /// <summary>
        /// Zero-pads the number to 7 digits for a 4-digit Convenio, 5 for a 6-digit one and 10 for
        /// a 7-digit one, then prefixes the Convenio. A modulo-11 digit is appended unless the
        /// Convenio has 7 digits. For example, Convenio 1234 and number 56 give 12340000056 plus
        /// one digit, 12 characters. A 7-digit Convenio gives 17 characters. GerarBoleto rejects
        /// any other total.
        /// </summary>
        private void NossoNumero(ref Entidades.MV_Boleto boleto)
        {
            boleto.NossoNumero = string.Format("{0:00000}", boleto.NossoNumero.Int());

            if (boleto.Convenio.Length == 4)
                boleto.NossoNumero = string.Format("{0:0000000}", boleto.NossoNumero.Int());
            else if (boleto.Convenio.Length == 6)
                boleto.NossoNumero = string.Format("{0:00000}", boleto.NossoNumero.Int());
            else if (boleto.Convenio.Length == 7)
                boleto.NossoNumero = string.Format("{0:0000000000}", boleto.NossoNumero.Int());

            boleto.NossoNumero = String.Join("", boleto.Convenio, boleto.NossoNumero);
            if (!(boleto.Convenio.Length == 7))
                boleto.NossoNumero += new DV_Modulo_11().NossoNumero_BancodoBrasil(boleto.NossoNumero);
        }

        /// <summary>
        /// Group 1 (bank code, 9, the first 5 free-field characters and a modulo-10 digit, 10
        /// characters in all) is split 5.5. Groups 2 and 3 (10 characters plus their digit) are
        /// split 5.6. The line ends with the barcode digit, the due factor and the amount in cents.
        /// </summary>
        private void LinhaDigitavel(ref Entidades.MV_Boleto boleto, string codigoBarras, string campoLivre)
        {
            // Código de Barras - Posição 5 à 44 data - agência - nosso número
            int dvCodigoBarras = new DV_Modulo_11().CodigoBarras(codigoBarras);

            // Primeiro segmento da linha digitável - Código do Banco, moeda, digito verificador do campo livre, Cedente parte 1
            string campoLivrePt1 = string.Format("{0:000}", boleto.NumeroBanco.ToString().Int()) + "9" + campoLivre.Substring(0, 5);
            string cedenteParte2 = campoLivre.Substring(5, 10);
            // Terceiro segmento da linha digitável - Nosso número + Constante (3) 
            string nossonumeroParte2 = campoLivre.Substring(15, 10);

            // Digito verificador dos segmentos
            int dvPt1 = new DV_Modulo_10().LinhaDigitavel(campoLivrePt1);
            int dvPt2 = new DV_Modulo_10().LinhaDigitavel(cedenteParte2);
            int dvPt3 = new DV_Modulo_10().LinhaDigitavel(nossonumeroParte2);

            campoLivrePt1 = string.Format("{0}.{1}", (campoLivrePt1 + dvPt1.ToString()).Substring(0, 5), (campoLivrePt1 + dvPt1.ToString()).Substring((campoLivrePt1 + dvPt1.ToString()).Length - 5));
            cedenteParte2 = string.Format("{0}.{1}", (cedenteParte2 + dvPt2.ToString()).Substring(0, 5), (cedenteParte2 + dvPt2.ToString()).Substring((cedenteParte2 + dvPt2.ToString()).Length - 6));
            nossonumeroParte2 = string.Format("{0}.{1}", (nossonumeroParte2 + dvPt3.ToString()).Substring(0, 5), (nossonumeroParte2 + dvPt3.ToString()).Substring((nossonumeroParte2 + dvPt3.ToString()).Length - 6));

            boleto.LinhaDigitavel = string.Format("{0} {1} {2} {3} {4}{5}", campoLivrePt1, cedenteParte2, nossonumeroParte2, dvCodigoBarras, string.Format("{0:0000}", FatorVencimentoHelper.Valor(boleto.DataVencimento)), string.Format("{0:0000000000}", boleto.Valor * 100));
        }
    }
}
