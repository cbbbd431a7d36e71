/*
 * Builds the message, nosso número, barcode and typed line of a boleto whose free field starts
 * with a carteira-prefixed nosso número. GerarBoleto appends protest, interest and fine lines.
 * NossoNumero then makes a 12-character number from the carteira (3), an 8-digit number and a
 * modulo-10 digit that also covers agency and account. The free field adds agency, account,
 * account digit and 000. LinhaDigitavel gets the 43-digit barcode before GerarBoleto inserts its
 * modulo-11 digit, and all results go into the boleto passed by reference.
 */
namespace Jalritor.Boleto.Cobranca.Emissao
{
    class Itau
    {
        public void GerarBoleto(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto)
        {
            string mensagemAutomatica = string.Empty;
            switch (boleto.CodigoProtesto)
            {
                case 1:
                    mensagemAutomatica += string.Format("Protestar no {0}º dia corrido após o vencimento{1}", boleto.NumeroDiasProtesto, System.Environment.NewLine);
                    break;
                case 2:
                    mensagemAutomatica += string.Format("Protestar no {0}º dia útil após o vencimento{1}", boleto.NumeroDiasProtesto, System.Environment.NewLine);
                    break;
            }

            // Interest is shown whenever JurosMora is positive, always as an amount per day: Valor
            // times JurosMora over 100, so 200 at 0.5 gives 1. CodigoJurosMora and CodigoDesconto
            // are not read here.
            if (boleto.JurosMora > 0)
            {
                mensagemAutomatica += string.Format("Juros de mora de R$ {0} por dia de atraso{1}", global::Evvavex.Util.FormatHelper.Valor(boleto.Valor * boleto.JurosMora / 100, 2, 2), System.Environment.NewLine);
            }

            if (boleto.Multa > 0)
                mensagemAutomatica += string.Format("Multa por atraso {0}%{1}", global::Evvavex.Util.FormatHelper.Valor(boleto.Multa, 2, 2), System.Environment.NewLine);

            // Trim drops the separating space when the caller's message is empty, and the trailing
            // newline.
            boleto.Mensagem = string.Format("{0} {1}", boleto.Mensagem, mensagemAutomatica).Trim();

            NossoNumero(ref boleto);

            // Nosso número (12), agency (4), account (5), account digit and 000 make 25 characters
            // when DigitoConta is one character. Agencia under 4 or Conta under 5 characters
            // throws in Substring.
            string campoLivre = string.Join("", new string[]{
                boleto.NossoNumero,
                boleto.Agencia.Substring(0, 4),
                boleto.Conta.Substring(0, 5),
                boleto.DigitoConta,
                "000",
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
            codigoBarras += string.Format("{0:0000000000}", boleto.Valor * 100);
            codigoBarras += campoLivre;


            // Called before the check digit is inserted, so the general digit is computed over the
            // 43-digit string.
            LinhaDigitavel(ref boleto, codigoBarras, campoLivre);

            int dvBarra = new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_11().CodigoBarras(codigoBarras);
            // The modulo-11 digit is placed after bank and currency, giving 44 characters.
            codigoBarras = string.Format("{0}{1}{2}", codigoBarras.Substring(0, 4), dvBarra, codigoBarras.Substring(4));

            boleto.CodigoBarras = codigoBarras;
        }

        private void NossoNumero(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto)
        {
            // Pads the number to 8 digits; for example, 4567 becomes 00004567.
            boleto.NossoNumero = string.Format("{0:00000000}", global::Evvavex.Util.ConversorHelper.Int(boleto.NossoNumero));
            // Prefixes the first 3 characters of the carteira, so Carteira must have at least 3
            // characters.
            boleto.NossoNumero = string.Join("", new string[]{
                boleto.Carteira.Substring(0, 3),
                boleto.NossoNumero,
            });
            // A modulo-10 digit over agency (4), account (5) and the 11-character carteira plus
            // number (20 digits) completes 12 characters. The object array lets the int digit join
            // as text.
            boleto.NossoNumero = string.Join("", new object[]{
                boleto.NossoNumero, new global::Jalritor.Boleto.Cobranca.UtilBoleto.DV_Modulo_10().LinhaDigitavel(boleto.Agencia.Substring(0, 4) + boleto.Conta.Substring(0, 5) + boleto.NossoNumero)
            });
        }


        private void LinhaDigitavel(ref global::Jalritor.Boleto.Cobranca.Entidades.MV_Boleto boleto, string codigoBarras, string campoLivre)
        {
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
            // The first digit covers bank, currency and free-field positions 0-4; the others each
            // cover one 10-character block.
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
