/*
 * Computes modulo-11 check digits for boleto identifiers, such as bank-specific "nosso número"
 * variants, the 44-digit barcode and the Caixa free field. Each method multiplies digits by a
 * cycle of weights and reduces the sum modulo 11. The cycles run 2 up to 9, 2 up to 7, or 9 down
 * to 2, counted from the rightmost digit, and Sicoob uses its own left-to-right cycle. Two private
 * helpers return only the remainder, and each public method maps it to a digit or letter. The
 * Banrisul and Bradesco variants alter the number itself whenever the remainder is 1, retrying
 * until it is not.
 */
using Evvavex.Util;

namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
    internal class DV_Modulo_11
    {
        public string NossoNumero_BancodoBrasil(string NossoNumero)
        {
            // The helper weights digits 9 down to 2 from the right. For "123", 3·9 + 2·8 + 1·7 =
            // 50 and 50 % 11 = 6, giving "6". A remainder of 10 cannot be a single digit, so it
            // becomes "X".
            int num = RestoDivisaoNossoNumero_Inicio_9(NossoNumero);
            if (num > 9)
                return "X";

            return num.ToString();
        }

        public string NossoNumero_Banrisul(string NossoNumero)
        {
            int DV;
            // Each pass weights digits 2 to 7 from the right. On a remainder of 1, the last digit
            // is raised by one (9 wraps to 0) and the sum is redone. For "6", 12 % 11 = 1, so the
            // number becomes "7". Then 14 % 11 = 3, the digit is 8, and the result is "78".
            while (true)
            {
                int PesoTemp = 2;
                int digito = 0;
                int soma = 0;
                for (int i = (NossoNumero.Length - 1); i >= 0; i--)
                {
                    digito = ConversorHelper.Int(NossoNumero.Substring(i, 1));
                    soma += (digito * PesoTemp);
                    if (PesoTemp >= 7)
                        PesoTemp = 2;
                    else
                        PesoTemp++;
                }
                
                DV = (soma % 11);
                if (DV != 1)
                    break;

                var strTemp = NossoNumero;

                NossoNumero = strTemp.Substring(0, strTemp.Length - 1);
                NossoNumero += (ConversorHelper.Int(strTemp.Substring(strTemp.Length - 1, 1)) + 1) >= 10
                    ? "0"
                    : (ConversorHelper.Int(strTemp.Substring(strTemp.Length - 1, 1)) + 1).ToString();
            }

            // The loop has already ruled out remainder 1, so the digit is 0 for remainder 0 and
            // otherwise falls between 1 and 9.
            if (DV == 0)
            {
                DV = 0;
            }
            else
            {
                DV = (11 - DV);
            }

            // The result joins the possibly altered number with its digit, so callers must use the
            // returned number rather than their input.
            return $"{NossoNumero}{DV}";
        }

        public string NossoNumero_Caixa(string NossoNumero)
        {
            // Remainders 0 and 1 would give 11 and 10, so both map to "0".
            int num = RestoDivisaoNossoNumero_Inicio_2(NossoNumero, "", 9);
            num = (11 - num);
            if (num > 9)
                return "0";

            return num.ToString();
        }

        public string NossoNumero_Sicredi(string NossoNumero, string Agencia, string Posto, string CodigoCedente)
        {
            // The parts are zero-padded to 4, 2 and 5 digits before joining, so short inputs still
            // line up in fixed positions.
            Agencia = ($"{ConversorHelper.Int(Agencia):0000}");
            Posto = ($"{ConversorHelper.Int(Posto):00}");
            CodigoCedente = ($"{ConversorHelper.Int(CodigoCedente):00000}");

            string fullStr = $"{Agencia}{Posto}{CodigoCedente}{NossoNumero}";

            int num = RestoDivisaoNossoNumero_Inicio_2(fullStr, "", 9);
            num = (11 - num);
            if (num > 9)
                num = 0;

            return num.ToString();
        }

        public string NossoNumero_Bradesco(string NossoNumero)
        {
            int DV;
            // Same adjust-and-retry loop as the Banrisul method, but only the digit is returned.
            // Any bump to the last digit of the number is discarded.
            while (true)
            {
                int PesoTemp = 2;
                int digito = 0;
                int soma = 0;

                for (int i = (NossoNumero.Length - 1); i >= 0; i--)
                {
                    digito = ConversorHelper.Int(NossoNumero.Substring(i, 1));
                    soma += (digito * PesoTemp);
                    if (PesoTemp >= 7)
                        PesoTemp = 2;
                    else
                        PesoTemp++;
                }

                DV = (soma % 11);
                if (DV != 1)
                    break;

                var strTemp = NossoNumero;
                
                NossoNumero = strTemp.Substring(0, strTemp.Length - 1);
                NossoNumero += (ConversorHelper.Int(strTemp.Substring(strTemp.Length - 1, 1)) + 1) >= 10
                    ? "0"
                    : (ConversorHelper.Int(strTemp.Substring(strTemp.Length - 1, 1)) + 1).ToString();
            }

            if (DV == 0)
            {
                DV = 0;
            }
            else
            {
                DV = (11 - DV);
            }

            return DV.ToString();
        }

        public int NossoNumero_Unicred(string strNumero)
        {
            int num = RestoDivisaoNossoNumero_Inicio_2(strNumero, "", 9);
            // Same mapping as the Caixa method, returned as an int.
            num = (11 - num);
            if (num > 9)
                num = 0;
            return num;
        }

        private int RestoDivisaoNossoNumero_Inicio_9(string NossoNumero)
        {
            int PesoTemp = 9;
            int digito = 0;
            int soma = 0;

            for (int i = (NossoNumero.Length - 1); i >= 0; i--)
            {
                digito = ConversorHelper.Int(NossoNumero.Substring(i, 1));
                soma = (soma + (digito * PesoTemp));
                if (PesoTemp == 2)
                    PesoTemp = 9;
                else
                    PesoTemp = (PesoTemp - 1);
            }

            return (soma % 11);
        }
        /// <summary>
        /// The carteira is prepended to the number. Weights run from 2 up to moduloFim, counting
        /// from the rightmost digit, and then restart at 2.
        /// </summary>
        private int RestoDivisaoNossoNumero_Inicio_2(string nossoNumero, string carteira = "", int moduloFim = 9)
        {
            string fullStr = carteira + nossoNumero;
            int PesoTemp = 2;
            int digito = 0;
            int soma = 0;

            for (int i = (fullStr.Length - 1); i >= 0; i--)
            {
                digito = ConversorHelper.Int(fullStr.Substring(i, 1));
                soma += (digito * PesoTemp);
                if (PesoTemp == moduloFim)
                    PesoTemp = 2;
                else
                    PesoTemp++;
            }

            return (soma % 11);
        }
        public int CodigoBarras(string CodigoBarras)
        {
            int s = 2;
            int digito = 0;
            int soma = 0;
            int resto = 0;
            int DV_Mod11;
            // Only the last 43 characters are weighted, using weights 2 to 9 from the right. A
            // string shorter than 43 characters makes Substring throw.
            for (int index = 1; index <= 43; ++index)
            {
                digito = ConversorHelper.Int(CodigoBarras.Substring(CodigoBarras.Length - index).Substring(0, 1));
                if (s > 9)
                {
                    s = 2;
                }

                soma += digito * s;
                ++s;
            }

            resto = soma % 11;
            DV_Mod11 = 11 - resto;
            // Remainders 0, 1 and 10 all yield 1, so this method never returns 0.
            if (DV_Mod11 == 0 || DV_Mod11 > 9 || DV_Mod11 == 1)
                return 1;
            return DV_Mod11;
        }

        public int CodigoBarras_Caixa(string CodigoBarras)
        {
            int s = 2;
            int digito = 0;
            int soma = 0;
            int resto = 0;
            int DV_Mod11;
            for (int index = 1; index <= 43; ++index)
            {
                digito = ConversorHelper.Int(CodigoBarras.Substring(CodigoBarras.Length - index).Substring(0, 1));
                if (s > 9)
                {
                    s = 2;
                }

                soma = soma + digito * s;
                ++s;
            }

            // Sums below 11 skip the modulo. For example, a sum of 3 returns 8.
            if (soma < 11)
                return 11 - soma;
            resto = soma % 11;
            DV_Mod11 = 11 - resto;
            // Remainders 0 and 1 give 1.
            if (DV_Mod11 == 0 || DV_Mod11 > 9)
                return 1;
            return DV_Mod11;
        }

        public int CampoLivre_Caixa(string CampoLivre)
        {
            int peso = 2;
            int digito = 0;
            int soma = 0;
            int resto = 0;
            int DV_Mod11;
            // The whole string is weighted 2 to 9 from the right, with the same small-sum shortcut
            // as the Caixa barcode method.
            for (int index = CampoLivre.Length - 1; index >= 0; --index)
            {
                digito = ConversorHelper.Int(CampoLivre.Substring(index, 1));
                soma += digito * peso;
                if (peso == 9)
                    peso = 2;
                else
                    ++peso;
            }

            if (soma < 11)
                return 11 - soma;
            resto = soma % 11;
            DV_Mod11 = 11 - resto;
            // Unlike the barcode methods, the remainders 0 and 1 give 0 here.
            if (DV_Mod11 > 9)
                return 0;
            return DV_Mod11;
        }

        public string CampoLivre_Sicredi(string strNumero)
        {
            int num = RestoDivisaoNossoNumero_Inicio_2(strNumero, "", 9);
            // Remainders 0 and 1 give 0. Other remainders give 11 minus the remainder, which lies
            // between 2 and 9.
            if (num <= 1)
            {
                num = 0;
            }
            else
            {
                num = 11 - num;
                if (num > 9)
                    num = 0;
            }

            return num.ToString();
        }

        public string NossoNumero_Sicoob(string strNumero)
        {
            int soma = 0;
            int digito = 0;
            int posicao = 0;

            int i;
            // Weights 3, 1, 9, 7 cycle from the leftmost digit. Zero digits still advance the
            // cycle, because posicao increments for every character.
            for (i = 0; i <= strNumero.Length - 1; i++)
            {
                if (ConversorHelper.Int(strNumero[i].ToString()) > 0)
                {
                    if (posicao == 0)
                        soma = (soma + (ConversorHelper.Int(strNumero[i].ToString()) * 3));
                    else if (posicao == 1)
                        soma = (soma + ConversorHelper.Int(strNumero[i].ToString()));
                    else if (posicao == 2)
                        soma = (soma + (ConversorHelper.Int(strNumero[i].ToString()) * 9));
                    else if (posicao == 3)
                        soma = (soma + (ConversorHelper.Int(strNumero[i].ToString()) * 7));
                }

                posicao++;
                if (posicao > 3)
                    posicao = 0;
            }

            // For "12", 1·3 + 2·1 = 5, so the digit is 11 − 5 = 6. Remainders 0 and 1 give 0.
            digito = (soma % 11);
            if (digito == 0 || digito == 1)
                digito = 0;
            else
                digito = 11 - digito;

            return digito.ToString();
        }

        public string Sisprime(string nossoNumero, string carteira)
        {
            // The carteira is padded to two digits and prepended, and the weights cycle 2 to 7.
            // Remainder 1 maps to the letter "P", and remainders 2 to 10 give 9 down to 1.
            int num = RestoDivisaoNossoNumero_Inicio_2(nossoNumero, ConversorHelper.Int(carteira).ToString("00"), 7);
            if (num == 1)
                return "P";
            if (num == 0)
                return "0";

            return (11 - num).ToString();
        }
    }
}
