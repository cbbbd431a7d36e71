/*
 * Builds the message, nosso número, barcode and typed line of a boleto. Its free field is agency,
 * account with digit and a year-prefixed nosso número. GerarBoleto appends protest, interest,
 * discount and fine lines. NossoNumero then builds 11 characters from two year digits, an 8-digit
 * number and a modulo-11 digit. LinhaDigitavel receives the 43-digit barcode before GerarBoleto
 * inserts the barcode's modulo-11 digit, and every result goes into the boleto passed by
 * reference.
 */
namespace Jalritor.Boleto.Cobranca.Emissao
{
    class Unicred
    {
        public void GerarBoleto(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto)
        {
            string mensagemAutomatica = string.Empty;
            // Code 3 adds an explicit no-protest line; codes not listed add nothing.
            switch (boleto.CodigoProtesto)
            {
                case 1:
                    mensagemAutomatica += string.Format("Protestar no {0}º dia corrido após o vencimento{1}", boleto.NumeroDiasProtesto, System.Environment.NewLine);
                    break;
                case 2:
                    mensagemAutomatica += string.Format("Protestar no {0}º dia útil após o vencimento{1}", boleto.NumeroDiasProtesto, System.Environment.NewLine);
                    break;
                case 3:
                    mensagemAutomatica += string.Format("Não protestar{0}", System.Environment.NewLine);
                    break;
            }

            // Code 1 gives an amount per day, Valor times JurosMora over 100 (200 at 0.5 gives 1).
            // Code 2 prints a monthly rate, and code 3 says no interest is charged.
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

            // Code 1 takes its amount from DescontoAntecipacao, while codes 2 and 3 read
            // DescontoPontualidadePercentual. Code 3 spreads the amount over 30 days: Valor 300 at
            // 3 gives 9, shown as 0.30 per day.
            switch (boleto.CodigoDesconto)
            {
                case 1:
                    mensagemAutomatica += string.Format("Desconto de R$ {0} até a data de vencimento.{1}", global::Evvavex.Util.FormatHelper.Valor(boleto.Valor * boleto.DescontoAntecipacao / 100, 2, 2), System.Environment.NewLine);
                    break;
                case 2:
                    mensagemAutomatica += string.Format("Desconto de {0}% até a data de vencimento.{1}", global::Evvavex.Util.FormatHelper.Valor(boleto.DescontoPontualidadePercentual, 2, 2), System.Environment.NewLine);
                    break;
                case 3:
                    mensagemAutomatica += string.Format("Desconto antecipação de R$ {0} por dia.{1}", global::Evvavex.Util.FormatHelper.Valor(boleto.Valor * boleto.DescontoPontualidadePercentual / 100 / 30, 2, 2), System.Environment.NewLine);
                    break;
            }
            if (boleto.Multa > 0)
                mensagemAutomatica += string.Format("Multa por atraso {0}%{1}", global::Evvavex.Util.FormatHelper.Valor(boleto.Multa, 2, 2), System.Environment.NewLine);

            // Trim drops the separating space when the caller's message is empty, and the trailing
            // newline.
            boleto.Mensagem = string.Format("{0} {1}", boleto.Mensagem, mensagemAutomatica).Trim();

            NossoNumero(ref boleto);

            string campoLivre = string.Empty;

            // Agency is padded to 4 and account plus its digit to 10. PadLeft never shortens, so
            // longer values make the field longer than 25.
            campoLivre += boleto.Agencia.PadLeft(4, '0') + (boleto.Conta + boleto.DigitoConta).PadLeft(10, '0');
            // Appending the 11-character nosso número completes the 25 characters.
            campoLivre += boleto.NossoNumero;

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
            codigoBarras += string.Format("{0:0000000000}", boleto.Valor * 100);
            codigoBarras += campoLivre;


            // Called while the barcode still has 43 digits, so the general digit matches the
            // barcode digit inserted next.
            LinhaDigitavel(ref boleto, codigoBarras, campoLivre);

            int dvBarra = new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().CodigoBarras(codigoBarras);
            // The modulo-11 digit is inserted after bank and currency, giving 44 characters.
            codigoBarras = string.Format("{0}{1}{2}", codigoBarras.Substring(0, 4), dvBarra, codigoBarras.Substring(4));

            boleto.CodigoBarras = codigoBarras;
        }

        private void NossoNumero(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto)
        {
            // Pads the number to 8 digits; for example, 567 becomes 00000567.
            boleto.NossoNumero = string.Format("{0:00000000}", global::Evvavex.Util.ConversorHelper.Int(boleto.NossoNumero));
            // Prefixes characters 2 and 3 of DataDocumento's year text, which are the last two
            // digits of a four-digit year.
            boleto.NossoNumero = string.Format("{0}{1}", boleto.DataDocumento.Year.ToString().Substring(2, 2), boleto.NossoNumero);
            // A modulo-11 digit over these 10 digits gives the 11-character nosso número.
            boleto.NossoNumero += new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().NossoNumero_Unicred(boleto.NossoNumero).ToString();
        }


        private void LinhaDigitavel(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto, string codigoBarras, string campoLivre)
        {
            int dvGeral = new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().CodigoBarras(codigoBarras);

            // The first field is bank (3), 9 and free-field positions 0-4, for 9 digits before its
            // modulo-10 digit.
            string p0_3 = string.Format("{0:000}", boleto.NumeroBanco)
                        + "9"
                        + campoLivre.Substring(0, 5);
            string p1_1 = campoLivre.Substring(5, 10);
            string p2_2 = campoLivre.Substring(15, 10);

            string p3_1;
            string p4_5;

            int p0x_3;
            int p3x_1;
            int p4x_5;

            global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_10 dvModulo10 = new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_10();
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
