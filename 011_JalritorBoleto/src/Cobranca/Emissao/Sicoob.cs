/*
 * Builds the message, nosso número, barcode and typed line of a boleto. Its free field is
 * carteira, agency, a fixed 01, beneficiary code, nosso número and a fixed 001. GerarBoleto
 * appends protest, interest, discount and fine lines. NossoNumero then pads the number to 9 digits
 * and appends a modulo-11 digit computed together with agency and beneficiary code. The 43-digit
 * barcode goes to LinhaDigitavel, which rebuilds its first field from carteira and agency, before
 * GerarBoleto inserts the barcode digit. Results are written into the boleto passed by reference.
 */
using System;

namespace Jalritor.Boleto.Cobranca.Emissao
{
    class Sicoob
    {
        public void GerarBoleto(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto)
        {
            string mensagemAutomatica = string.Empty;
            // Besides codes 1 and 2, code 8 adds a negativação notice after the given number of
            // calendar days. Other codes add nothing.
            switch (boleto.CodigoProtesto)
            {
                case 1:
                    mensagemAutomatica += string.Format("Protestar no {0}º dia corrido após o vencimento{1}", boleto.NumeroDiasProtesto, System.Environment.NewLine);
                    break;
                case 2:
                    mensagemAutomatica += string.Format("Protestar no {0}º dia útil após o vencimento{1}", boleto.NumeroDiasProtesto, System.Environment.NewLine);
                    break;
                case 8:
                    mensagemAutomatica += string.Format("Título sujeito a negativação no {0}º dia corrido após o vencimento", boleto.NumeroDiasProtesto);
                    break;
            }

            // Only code 1 (amount per day, Valor times JurosMora over 100) and code 2 (monthly
            // percentage) add a line.
            switch (boleto.CodigoJurosMora)
            {
                case 1:
                    mensagemAutomatica += string.Format("Juros de mora de R$ {0} por dia de atraso{1}", global::Evvavex.Util.FormatHelper.Valor(boleto.Valor * boleto.JurosMora / 100, 2, 2), System.Environment.NewLine);
                    break;
                case 2:
                    mensagemAutomatica += string.Format("Juros de mora de {0}% por mes de atraso{1}", global::Evvavex.Util.FormatHelper.Valor(boleto.JurosMora, 2, 2), System.Environment.NewLine);
                    break;
            }

            // Code 1 converts the punctuality percentage into an amount, for example Valor 500 at
            // 2 gives 10; code 2 prints the percentage itself.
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

            // Trim drops the separating space when the caller's message is empty, and the trailing
            // newline.
            boleto.Mensagem = string.Format("{0} {1}", boleto.Mensagem, mensagemAutomatica).Trim();

            // Must run before the free field, which reads the nosso número with its check digit.
            NossoNumero(ref boleto);

            // The carteira is written as an unpadded integer, so the field has 25 characters only
            // when it has one digit. The beneficiary code is padded to 7. The nosso número with
            // its digit is read as an integer and padded to 8: 0000012343 becomes 00012343.
            string campoLivre = string.Join("", new object[]{
                global::Evvavex.Util.ConversorHelper.Int(boleto.Carteira), //1-3
                global::Evvavex.Util.ConversorHelper.Int(boleto.Agencia.Substring(0, 4)).ToString("0000"), //4-7
                "01", // Fixo 8-9
                string.Format("{0:0000000}", global::Evvavex.Util.ConversorHelper.Int(boleto.CodigoCedente.PadLeft(7, '0'))), //10-16
                string.Format("{0:00000000}", global::Evvavex.Util.ConversorHelper.Int(boleto.NossoNumero)), //17-24
                "001" //25-27
            });

            string codigoBarras = string.Empty;

            codigoBarras = string.Format("{0:000}", boleto.NumeroBanco);
            codigoBarras += "9"; /* Moeda Real */
            codigoBarras = codigoBarras ?? "";
            codigoBarras += string.Format("{0:0000}", global::Jalritor.Boleto.Cobranca.UtilBoleto.FatorVencimentoHelper.Valor(boleto.DataVencimento));
            // Value in cents padded to ten digits; for example, 150.75 becomes 0000015075.
            codigoBarras += string.Format("{0:0000000000}", boleto.Valor * 100);
            codigoBarras += campoLivre;

            // Called while the barcode still has 43 digits, so the typed line's general digit
            // matches the barcode digit.
            LinhaDigitavel(ref boleto, codigoBarras, campoLivre);

            int dvBarra = new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().CodigoBarras(codigoBarras);
            // The check digit goes after bank and currency, giving 44 characters.
            codigoBarras = string.Format("{0}{1}{2}", codigoBarras.Substring(0, 4), dvBarra, codigoBarras.Substring(4));

            boleto.CodigoBarras = codigoBarras;
        }

        private void NossoNumero(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto)
        {
            // Pads to 9 digits; for example, 1234 becomes 000001234.
            boleto.NossoNumero = string.Format("{0:000000000}", global::Evvavex.Util.ConversorHelper.Int(boleto.NossoNumero));
            // The digit input is agency (4), beneficiary code (10) and the number re-padded to 7,
            // for 21 digits in all. Each part is read as an integer before padding.
            string nossoNumeroParaDV = global::Evvavex.Util.ConversorHelper.Int(boleto.Agencia).ToString("0000")
                                     + global::Evvavex.Util.ConversorHelper.Int(boleto.CodigoCedente).ToString("0000000000")
                                     + global::Evvavex.Util.ConversorHelper.Int(boleto.NossoNumero).ToString("0000000");

            boleto.NossoNumero += new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().NossoNumero_Sicoob(nossoNumeroParaDV);
        }


        private void LinhaDigitavel(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto, string codigoBarras, string campoLivre)
        {
            int dvGeral = new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().CodigoBarras(codigoBarras);

            // Rebuilt from bank (3), 9, the carteira as an integer and agency (4). With a
            // one-digit carteira these are the same 9 characters as bank, currency and free-field
            // positions 0-4.
            string p0_3 = string.Format("{0:000}", global::Evvavex.Util.ConversorHelper.Int(boleto.NumeroBanco.ToString()))
                        + "9"
                        + global::Evvavex.Util.ConversorHelper.Int(boleto.Carteira).ToString()
                        + string.Format("{0:0000}", global::Evvavex.Util.ConversorHelper.Int(boleto.Agencia.Substring(0, 4)));
            string p1_1 = campoLivre.Substring(5, 10);
            string p2_2 = campoLivre.Substring(15, 10);

            string p3_1;
            string p4_5;

            int p0x_3;
            int p3x_1;
            int p4x_5;

            global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_10 dvModulo10 = new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_10();
            // One modulo-10 digit is computed for the first field and one for each following
            // 10-character block.
            p0x_3 = dvModulo10.LinhaDigitavel(p0_3);
            p3x_1 = dvModulo10.LinhaDigitavel(p1_1);
            p4x_5 = dvModulo10.LinhaDigitavel(p2_2);

            /* p0_3: 3 digitos do banco, 1 digito da moeda e 5 primeiras posicoes do campo livre
             * DAC : digito auto conferente. Gerado a partir do p0_3
             * 
             * p1_1 : 10 posicoes seguintes no campo livre
             * DAC  : digito auto conferente. Gerado a partir do p1_1.
             * 
             * p2_2 : 10 posicoes finais no campo livre
             * DAC  : digito auto conferente. Gerado a partir do p2_2.
             */
            /* Emite no formato XXXXX.YY */
            p0_3 = p0_3 + p0x_3.ToString();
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
