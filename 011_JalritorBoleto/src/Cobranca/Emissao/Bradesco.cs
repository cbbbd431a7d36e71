/*
 * Builds the message, nosso número, barcode and typed line of a boleto, writing each result back
 * into the boleto passed by reference. GerarBoleto first appends automatic protest, interest,
 * discount and fine lines to the message. NossoNumero then pads the nosso número and appends its
 * check digit. That value feeds a 25-character free field, and from it a 43-digit barcode without
 * its check digit. LinhaDigitavel receives that 43-digit string to write the typed line, after
 * which GerarBoleto inserts the modulo-11 digit and stores the 44-digit barcode.
 */
namespace Jalritor.Boleto.Cobranca.Emissao
{
    class Bradesco
    {
        public void GerarBoleto(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto)
        {
            string mensagemAutomatica = string.Empty;
            // Only protest codes 1 (calendar days) and 2 (business days) add a line; any other
            // code adds nothing. Each line ends with a newline so the next rule starts on its own
            // line.
            switch (boleto.CodigoProtesto)
            {
                case 1:
                    mensagemAutomatica += string.Format("Protestar no {0}º dia corrido após o vencimento{1}", boleto.NumeroDiasProtesto, System.Environment.NewLine);
                    break;
                case 2:
                    mensagemAutomatica += string.Format("Protestar no {0}º dia útil após o vencimento{1}", boleto.NumeroDiasProtesto, System.Environment.NewLine);
                    break;
            }

            // Code 1 turns JurosMora into an amount per day, Valor times JurosMora over 100; for
            // example, Valor 200 at 0.5 gives 1. Code 2 prints JurosMora as a monthly rate, and
            // code 3 says no interest is charged.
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

            // Code 1 converts the punctuality percentage to an amount (Valor 500 at 2 gives 10);
            // code 2 prints the percentage as given.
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

            // The caller's message and the automatic lines are joined by a space. Trim drops that
            // space when the message is empty, and it also drops the newline after the last
            // automatic line.
            boleto.Mensagem = string.Format("{0} {1}", boleto.Mensagem, mensagemAutomatica).Trim();

            // Must run before the free field is built, because the free field reads the padded
            // 11-digit nosso número.
            NossoNumero(ref boleto);

            // The free field is agency (4), carteira (2), the 11-digit nosso número without its
            // check digit, the account read as an integer and padded to 7, and a trailing 0, for
            // 25 characters. Agencia shorter than 4 or Carteira shorter than 2 characters makes
            // Substring throw.
            string campoLivre = string.Join("", new string[]{
                boleto.Agencia.Substring(0, 4),
                boleto.Carteira.Substring(0, 2),
                boleto.NossoNumero.Substring(0, 11), /* Nosso numero sem o digito verificador. */
                string.Format("{0:0000000}", global::Evvavex.Util.ConversorHelper.Int(boleto.Conta)),
                "0",
            });

            string codigoBarras = string.Empty;

            /* 3     - Código do Banco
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
            // Value in cents padded to ten digits; for example, 150.75 becomes 0000015075.
            codigoBarras += string.Format("{0:0000000000}", boleto.Valor * 100);
            codigoBarras += campoLivre;


            // Called while codigoBarras still has 43 digits, so the general digit in the typed
            // line is computed over the same string as the barcode digit below.
            LinhaDigitavel(ref boleto, codigoBarras, campoLivre);

            int dvBarra = new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().CodigoBarras(codigoBarras);
            // Inserts the check digit after bank code and currency, giving the 44 characters of
            // the layout above.
            codigoBarras = string.Format("{0}{1}{2}", codigoBarras.Substring(0, 4), dvBarra, codigoBarras.Substring(4));

            boleto.CodigoBarras = codigoBarras;
        }

        private void NossoNumero(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto)
        {
            // Reads the nosso número as a long and pads it to 11 digits; for example, 1234 becomes
            // 00000001234.
            boleto.NossoNumero = string.Format("{0:00000000000}", global::Evvavex.Util.ConversorHelper.Long(boleto.NossoNumero));
            // The check digit is computed over the carteira (2) plus these 11 digits, leaving a
            // 12-character nosso número.
            boleto.NossoNumero += new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().NossoNumero_Bradesco(boleto.Carteira.Substring(0, 2) + boleto.NossoNumero);
        }


        private void LinhaDigitavel(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto, string codigoBarras, string campoLivre)
        {
            // This is the same modulo-11 digit that GerarBoleto later inserts into the barcode.
            int dvGeral = new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().CodigoBarras(codigoBarras);

            string p0_3 = string.Format("{0:000}", global::Evvavex.Util.ConversorHelper.Int(boleto.NumeroBanco.ToString()));
            string p3_1 = "9";
            string p4_5 = campoLivre.Substring(0, 5);

            string p1_1 = campoLivre.Substring(5, 10);
            string p2_2 = campoLivre.Substring(15, 10);

            int p0x_3;
            int p3x_1;
            int p4x_5;

            global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_10 dvModulo10 = new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_10();
            // Each field gets its own modulo-10 digit. The first covers the 9 characters of bank,
            // currency and free-field positions 0-4.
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
            // Field one has 10 characters, split 5 and 5 around the dot; fields two and three have
            // 11 characters, split 5 and 6.
            p0_3 = string.Format("{0}.{1}", p0_3.Substring(0, 5), p0_3.Substring(p0_3.Length - 5));
            p3_1 = p1_1 + p3x_1.ToString();
            p3_1 = string.Format("{0}.{1}", p3_1.Substring(0, 5), p3_1.Substring(p3_1.Length - 6));
            p4_5 = p2_2 + p4x_5.ToString();
            p4_5 = string.Format("{0}.{1}", p4_5.Substring(0, 5), p4_5.Substring(p4_5.Length - 6));

            // The three dotted fields are separated by spaces, followed by the general digit and
            // then the 4-digit due-date factor joined directly to the 10-digit value in cents.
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
