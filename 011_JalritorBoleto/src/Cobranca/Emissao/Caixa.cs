/*
 * Builds the message, nosso número, barcode and typed line of a boleto. Its free field interleaves
 * pieces of a 17-digit nosso número after the beneficiary code. GerarBoleto appends automatic
 * protest, interest, discount and fine lines, then NossoNumero checks the carteira and adds its
 * prefix and check digit. The free field gets its own modulo-11 digit. The 43-digit barcode
 * reaches LinhaDigitavel before its check digit is inserted, and both the general digit and the
 * barcode digit use CodigoBarras_Caixa. Every result is stored on the boleto passed by reference.
 */
using System;

namespace Jalritor.Boleto.Cobranca.Emissao
{
    class Caixa
    {
        public void GerarBoleto(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto)
        {
            string mensagemAutomatica = string.Empty;
            switch (boleto.CodigoProtesto)
            {
                case 1:
                    // Code 1 is worded as calendar days only when more than 5 days are set; 5 or
                    // fewer are worded as business days, as in code 2. For example, 3 days gives
                    // the business-day text.
                    if (boleto.NumeroDiasProtesto > 5)
                        mensagemAutomatica += string.Format("Protestar no {0}º dia corrido após o vencimento{1}", boleto.NumeroDiasProtesto, System.Environment.NewLine);
                    else
                        mensagemAutomatica += string.Format("Protestar no {0}º dia útil após o vencimento{1}", boleto.NumeroDiasProtesto, System.Environment.NewLine);
                    break;
                case 2:
                    mensagemAutomatica += string.Format("Protestar no {0}º dia útil após o vencimento{1}", boleto.NumeroDiasProtesto, System.Environment.NewLine);
                    break;
            }

            // Code 1 gives an amount per day, Valor times JurosMora over 100 (200 at 0.5 gives 1).
            // Code 2 prints JurosMora as a monthly rate, and code 3 says no interest is charged.
            switch (boleto.CodigoJurosMora)
            {
                case 1:
                    mensagemAutomatica += string.Format("Juros de mora de R$ {0} por dia de atraso{1}", global::Evvavex.Util.FormatHelper.Valor(boleto.Valor * boleto.JurosMora / 100, 2, 2), System.Environment.NewLine);
                    break;
                case 2:
                    mensagemAutomatica += string.Format("Juros de mora de {0}% por mes de atraso{1}", global::Evvavex.Util.FormatHelper.Valor(boleto.JurosMora, 2, 2), System.Environment.NewLine);
                    break;
                case 3:
                    mensagemAutomatica += string.Format("Não cobrar juros{0}", System.Environment.NewLine);
                    break;
            }

            // Code 1 converts the punctuality percentage to an amount; code 2 prints the
            // percentage itself. Other codes add nothing.
            switch (boleto.CodigoDesconto)
            {
                case 1:
                    mensagemAutomatica += string.Format("Desconto pontualidade de R$ {0}{1}", global::Evvavex.Util.FormatHelper.Valor(boleto.Valor * boleto.DescontoPontualidadePercentual / 100, 2, 2), System.Environment.NewLine);
                    break;
                case 2:
                    mensagemAutomatica += string.Format("Desconto pontualidade de {0}%{1}", global::Evvavex.Util.FormatHelper.Valor(boleto.DescontoPontualidadePercentual, 2, 2), System.Environment.NewLine);
                    break;
            }
            if (boleto.Multa > 0)
                mensagemAutomatica += string.Format("Multa por atraso {0}%{1}", global::Evvavex.Util.FormatHelper.Valor(boleto.Multa, 2, 2), System.Environment.NewLine);

            // Trim removes the separating space when the caller's message is empty, and the
            // newline after the last automatic line.
            boleto.Mensagem = string.Format("{0} {1}", boleto.Mensagem, mensagemAutomatica).Trim();

            // Must run before the free field, which reads its 18-character result. An unsupported
            // carteira throws here, before the barcode or typed line is set.
            NossoNumero(ref boleto);

            string p0_3;

            // A 7-character beneficiary code is used unchanged. Any other length keeps the first 6
            // characters and appends a modulo-11 digit, so a code shorter than 6 characters throws
            // in Substring.
            if (boleto.CodigoCedente.Length == 7)
                p0_3 = boleto.CodigoCedente; // Mantido por questão de compatibilidade com código criado anteriormente.
            else
                p0_3 = boleto.CodigoCedente.Substring(0, 6) + new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().NossoNumero_Caixa(boleto.CodigoCedente);

            string campoLivre = string.Empty;

            // After the 7-character code come the nosso número's zero-based positions 2-4, 0, 5-7,
            // 1 and 8-16. That covers all 17 digits, but not its own check digit. A check digit
            // over these 24 characters then makes 25.
            campoLivre += p0_3;
            campoLivre += boleto.NossoNumero.Substring(2, 3);
            campoLivre += boleto.NossoNumero.Substring(0, 1);
            campoLivre += boleto.NossoNumero.Substring(5, 3);
            campoLivre += boleto.NossoNumero.Substring(1, 1);
            campoLivre += boleto.NossoNumero.Substring(8, 9);
            campoLivre += new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().CampoLivre_Caixa(campoLivre).ToString();

            string codigoBarras = string.Empty;

            /* 104   - Código do Banco Caixa
             * 9     - Moeda: Real
             * DIGIT - Dígito Verificador
             * 9999  - Fator de Vencimento
             * 10    - Valor
             * 25    - Campo Livre
             * 
             * Total: 44 caracteres
             */
            codigoBarras = string.Format("{0:000}", boleto.NumeroBanco);
            codigoBarras += "9"; /* Moeda Real */
            codigoBarras = codigoBarras ?? "";
            codigoBarras += string.Format("{0:0000}", global::Jalritor.Boleto.Cobranca.UtilBoleto.FatorVencimentoHelper.Valor(boleto.DataVencimento));
            codigoBarras += string.Format("{0:0000000000}", boleto.Valor * 100);
            // The free field is read as a decimal and re-padded to 25 digits, which restores any
            // leading zeros. LinhaDigitavel is given the unconverted string.
            codigoBarras += string.Format("{0:0000000000000000000000000}", global::Evvavex.Util.ConversorHelper.Decimal(campoLivre));

            // Called while the barcode has 43 digits, so the typed line's general digit equals the
            // digit inserted below.
            LinhaDigitavel(ref boleto, codigoBarras, campoLivre);

            int dvBarra = new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().CodigoBarras_Caixa(codigoBarras);
            // The check digit goes right after bank code and currency, giving 44 characters.
            codigoBarras = string.Format("{0}{1}{2}", codigoBarras.Substring(0, 4), dvBarra, codigoBarras.Substring(4));

            boleto.CodigoBarras = codigoBarras;
        }

        private void NossoNumero(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto)
        {
            // Only carteira strings exactly "14" or "24" are accepted, and each becomes a prefix
            // to the number padded to 15 digits. For example, "14" and 123 give 14000000000000123.
            // Any other value, including one with spaces, throws.
            switch (boleto.Carteira)
            {
                case "14":
                    boleto.NossoNumero = "14" + string.Format("{0:000000000000000}", global::Evvavex.Util.ConversorHelper.Decimal(boleto.NossoNumero));
                    break;
                case "24":
                    boleto.NossoNumero = "24" + string.Format("{0:000000000000000}", global::Evvavex.Util.ConversorHelper.Decimal(boleto.NossoNumero));
                    break;
                default:
                    throw new Exception(string.Format("Carteira {0} informada é inválida.", boleto.Carteira));
            }

            // The modulo-11 digit is computed over all 17 digits, making the nosso número 18
            // characters.
            boleto.NossoNumero += new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().NossoNumero_Caixa(boleto.NossoNumero);
        }

        private void LinhaDigitavel(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto, string codigoBarras, string campoLivre)
        {
            // Uses the same CodigoBarras_Caixa routine as the barcode, over the 43-digit string
            // that lacks the digit.
            int dvGeral = new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().CodigoBarras_Caixa(codigoBarras);

            string p0_3 = string.Format("{0:000}", global::Evvavex.Util.ConversorHelper.Int(boleto.NumeroBanco.ToString()));
            string p3_1 = "9";
            string p4_5 = campoLivre.Substring(0, 5);

            string p1_1 = campoLivre.Substring(5, 10);
            string p2_2 = campoLivre.Substring(15, 10);

            int p0x_3;
            int p3x_1;
            int p4x_5;

            global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_10 dvModulo10 = new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_10();
            // Three modulo-10 digits are computed: one over bank, currency and free-field
            // positions 0-4, and one over each following 10-character block.
            p0x_3 = dvModulo10.LinhaDigitavel(p0_3 + p3_1 + p4_5);
            p3x_1 = dvModulo10.LinhaDigitavel(p1_1);
            p4x_5 = dvModulo10.LinhaDigitavel(p2_2);

            /* p0_3: 3 digitos do banco
             * p3_1: 1 digito da moeda
             * p4_5: 5 primeiras posicoes do campo livre
             * DAC : digito auto conferente. Gerado a partir do p0_3, p3_1 e p4_5
             * 
             * p1_1 : 10 posicoes seguintes no campo livre
             * DAC  : digito auto conferente. Gerado a partir do p1_1.
             * 
             * p2_2 : 10 posicoes finais no campo livre
             * DAC  : digito auto conferente. Gerado a partir do p2_2.
             */
            /* Emite no formato XXXXX.YY */
            p0_3 = p0_3 + p3_1 + p4_5 + p0x_3.ToString();
            // Field one has 10 characters split 5 and 5; fields two and three have 11 characters
            // split 5 and 6.
            p0_3 = string.Format("{0}.{1}", p0_3.Substring(0, 5), p0_3.Substring(p0_3.Length - 5));
            p3_1 = p1_1 + p3x_1.ToString();
            p3_1 = string.Format("{0}.{1}", p3_1.Substring(0, 5), p3_1.Substring(p3_1.Length - 6));
            p4_5 = p2_2 + p4x_5.ToString();
            p4_5 = string.Format("{0}.{1}", p4_5.Substring(0, 5), p4_5.Substring(p4_5.Length - 6));

            // The dotted fields come first, then the general digit, then the 4-digit due-date
            // factor joined to the 10-digit value in cents.
            boleto.LinhaDigitavel = string.Format("{0} {1} {2} {3} {4}{5}",
                p0_3,
                p3_1,
                p4_5,
                dvGeral,
                string.Format("{0:0000}", global::Jalritor.Boleto.Cobranca.UtilBoleto.FatorVencimentoHelper.Valor(boleto.DataVencimento)),
                string.Format("{0:0000000000}", boleto.Valor * 100));
        }
    }
}
