/*
 * Builds the message, nosso número, digitable line and barcode for a second bank layout and writes
 * them into the passed MV_Boleto. GerarBoleto adds the same code-driven message lines and puts two
 * fixed contact lines ahead of any existing message. NossoNumero then appends check digits to the
 * padded number. A free field is assembled from the emitter digit, agency, part of CodigoCedente
 * and the first 8 characters of that number, and is closed by DV_Modulo_10 and DV_Modulo_11. The
 * barcode body and digitable line follow the same layout as the other emitter, with the barcode
 * digit inserted at index 4.
 */
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Cobranca.Entidades;
using System;
using Evvavex.Util;

namespace Jalritor.Boleto.Cobranca.Emissao
{
    class Banrisul
    {
        /// <summary>
        /// Overwrites Mensagem, NossoNumero, LinhaDigitavel and CodigoBarras on the passed boleto.
        /// A second run repeats both the fixed contact lines and the computed lines.
        /// </summary>
        public void GerarBoleto(ref MV_Boleto boleto)
        {
            string mensagemCalculada = string.Empty;

            #region Regras para mensagem no corpo do boleto.
            switch (boleto.CodigoProtesto)
            {
                case 1:
                    mensagemCalculada += string.Format("Protestar no {0}º dia corrido após o vencimento{1}", boleto.NumeroDiasProtesto, Environment.NewLine);
                    break;
                case 2:
                    mensagemCalculada += string.Format("Protestar no {0}º dia útil após o vencimento{1}", boleto.NumeroDiasProtesto, Environment.NewLine);
                    break;
            }

            // Code 1 converts the rate into a daily amount, so Valor 300.00 with JurosMora 2 gives
            // 6.00 per day. Code 3 adds no line here.
            switch (boleto.CodigoJurosMora)
            {
                case 1:
                    mensagemCalculada += string.Format("Juros de mora de R$ {0} por dia de atraso{1}", (boleto.Valor * boleto.JurosMora / 100).Valor(), Environment.NewLine);
                    break;
                case 2:
                    mensagemCalculada += string.Format("Juros de mora de {0}% por mes de atraso{1}", boleto.JurosMora.Valor(), Environment.NewLine);
                    break;
                case 3:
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

            // The fixed contact lines always come first, then the existing Mensagem, then the
            // computed lines. Trim removes the final newline.
            boleto.Mensagem = string.Format("SAC BANRISUL - 0800 646 1515{0}OUVIDORIA BANRISUL - 0800 644 2200{1}{2} {3}", Environment.NewLine, Environment.NewLine, boleto.Mensagem, mensagemCalculada).Trim();

            NossoNumero(ref boleto);

            string nossoNumero = string.Empty;
            #region Código para gerar o nosso número.
            // Cedente gives 2 and Banco gives 1. An Emitente matching neither case adds nothing,
            // so the field then starts with the constant 1.
            switch (boleto.Emitente)
            {
                case UtilBoleto.Emitente.Cedente:
                    nossoNumero = "2";
                    break;
                case UtilBoleto.Emitente.Banco:
                    nossoNumero = "1";
                    break;
            }
            nossoNumero += "1";
            nossoNumero += boleto.Agencia.PadLeft(4, '0');
            // Takes 7 characters starting at index 4, so CodigoCedente needs at least 11
            // characters or Substring throws.
            nossoNumero += boleto.CodigoCedente.Substring(4, 7);
            // These first 8 characters are the zero-padded number NossoNumero produced, read
            // without the check digits it appended.
            nossoNumero += boleto.NossoNumero.Substring(0, 8).PadLeft(8, '0');
            nossoNumero += "40";
            // The 1 + 1 + 4 + 7 + 8 + 2 = 23 characters get a modulo-10 digit. The string
            // NossoNumero_Banrisul returns then replaces the whole field. LinhaDigitavel needs
            // that field to be at least 25 characters long.
            nossoNumero += new DV_Modulo_10().LinhaDigitavel(nossoNumero).ToString().Replace(" ", "");
            nossoNumero = new DV_Modulo_11().NossoNumero_Banrisul(nossoNumero);
            #endregion

            #region Gerando o código de Barra.
            string campoLivre = string.Empty;
            // Código do Banco
            campoLivre = string.Format("{0:000}", boleto.NumeroBanco);
            // 9 - Constante
            campoLivre += "9";

            campoLivre = campoLivre ?? "";

            campoLivre += string.Format("{0:0000}", FatorVencimentoHelper.Valor(boleto.DataVencimento));
            // Valor do documento com 10 caracteres
            campoLivre += string.Format("{0:0000000000}", boleto.Valor * 100);
            campoLivre += nossoNumero;

            // Runs on the body before the barcode digit is inserted, so its modulo-11 digit
            // matches the one computed just below.
            LinhaDigitavel(ref boleto, campoLivre, nossoNumero);

            int dvCodigoBarras = new DV_Modulo_11().CodigoBarras(campoLivre);
            // The digit goes in at index 4, after the bank code and the constant 9.
            campoLivre = string.Format("{0}{1}{2}", campoLivre.Substring(0, 4), dvCodigoBarras, campoLivre.Substring(4));

            boleto.CodigoBarras = campoLivre;
            #endregion
        }

        /// <summary>
        /// Zero-pads the number to 8 digits, appends the LinhaDigitavel_Banrisul modulo-10 digit
        /// and passes the result through NossoNumero_Banrisul. The return value becomes the new
        /// NossoNumero. GerarBoleto later reads only its first 8 characters.
        /// </summary>
        private void NossoNumero(ref MV_Boleto boleto)
        {
            // Formato enviado é 7 números + DV = 8
            boleto.NossoNumero = string.Format("{0:00000000}", boleto.NossoNumero.Int());

            // Calculo de DV 10 para Nosso número
            boleto.NossoNumero = string.Format("{0}{1}", boleto.NossoNumero, new DV_Modulo_10().LinhaDigitavel_Banrisul(boleto.NossoNumero));

            // Calculo de DV 11 para Nosso número
            boleto.NossoNumero = new DV_Modulo_11().NossoNumero_Banrisul(boleto.NossoNumero);
        }

        /// <summary>
        /// Gerando a linha digitável para o boleto
        /// </summary>
        /// <param name="codigoBarras">Código de barra</param>
        /// <param name="campoLivre">Campo para compor a linha digitável</param>
        private void LinhaDigitavel(ref MV_Boleto boleto, string codigoBarras, string campoLivre)
        {
            // Código de Barras - Posição 5 à 44 data - agência - nosso número
            int dvCodigoBarras = new DV_Modulo_11().CodigoBarras(codigoBarras);

            // Primeiro segmento da linha digitável - Código do Banco, moeda, digito verificador do campo livre, de 1(Cedente) ou 2 (Banco) + Zeros ou 1 + agencia (4 posições), Cedente parte 1
            string campoLivrePt1 = string.Format("{0:000}", boleto.NumeroBanco) + "9" + ((boleto.Emitente == UtilBoleto.Emitente.Banco) ? "1" : "2") + campoLivre.Substring(1, 4);
            // Segundo segmento da linha digitável - Cedente ultimos 6 caracteres + Trava do codigo do cliente
            string cedenteParte2 = campoLivre.Substring(5, 10);
            // Terceiro segmento da linha digitável - Nosso número + Constante (3) 
            string nossonumeroParte2 = campoLivre.Substring(15, 10);

            // Digito verificador dos segmentos
            int dvPt1 = new DV_Modulo_10().LinhaDigitavel(campoLivrePt1);
            int dvPt2 = new DV_Modulo_10().LinhaDigitavel(cedenteParte2);
            int dvPt3 = new DV_Modulo_10().LinhaDigitavel(nossonumeroParte2);

            // Group 1 is the bank code, 9, the emitter digit and free-field characters 1 to 4, 9
            // characters plus its digit, split 5.5. For Banco (1) and Cedente (2) the emitter
            // digit equals the free field's first character. Groups 2 and 3 are 10 characters plus
            // their digit, split 5.6.
            campoLivrePt1 = string.Format("{0}.{1}", (campoLivrePt1 + dvPt1.ToString()).Substring(0, 5), (campoLivrePt1 + dvPt1.ToString()).Substring((campoLivrePt1 + dvPt1.ToString()).Length - 5));
            cedenteParte2 = string.Format("{0}.{1}", (cedenteParte2 + dvPt2.ToString()).Substring(0, 5), (cedenteParte2 + dvPt2.ToString()).Substring((cedenteParte2 + dvPt2.ToString()).Length - 6));
            nossonumeroParte2 = string.Format("{0}.{1}", (nossonumeroParte2 + dvPt3.ToString()).Substring(0, 5), (nossonumeroParte2 + dvPt3.ToString()).Substring((nossonumeroParte2 + dvPt3.ToString()).Length - 6));

            // Ends with the barcode digit computed from the undigited body, then the due factor
            // and the amount in cents, formatted the same way as in GerarBoleto.
            boleto.LinhaDigitavel = string.Format("{0} {1} {2} {3} {4}{5}", campoLivrePt1, cedenteParte2, nossonumeroParte2, dvCodigoBarras, string.Format("{0:0000}", FatorVencimentoHelper.Valor(boleto.DataVencimento)), string.Format("{0:0000000000}", boleto.Valor * 100));
        }
    }
}
