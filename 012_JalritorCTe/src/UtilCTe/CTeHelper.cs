/*
 * Computes the modulo-11 check digit of a 43-character access key and appends it, giving the
 * 44-character key.
 */
using System;

namespace Jalritor.CT_e.UtilCTe
{
    public static class CTeHelper
    {
        public static string GerarChaveCompleta(string chaveSemDV, out int digitoVerificador)
        {
            digitoVerificador = 0;

            // Any other length returns an empty string with the out digit left at 0. A non-digit
            // character makes Convert.ToInt16 throw.
            if (chaveSemDV.Length != 43)
                return string.Empty;

            int peso = 0;
            int[] pesos = new int[] { 2, 3, 4, 5, 6, 7, 8, 9 };
            int digito = 0;

            // Weights run 2 to 9 from the rightmost digit leftward, then wrap back to 2 for the
            // ninth digit.
            for (int i = chaveSemDV.Length - 1; i >= 0; i--)
            {
                int num = Convert.ToInt16(chaveSemDV[i].ToString());
                int multiplicador = pesos[peso];

                int multiplicacao = num * multiplicador;

                peso++;

                if (peso == pesos.Length)
                    peso = 0;

                digito = digito + multiplicacao;
            }

            int retornoDV = 0;
            // Example: a weighted sum of 105 leaves remainder 6, so the digit is 11 - 6 = 5.
            // Remainders 0 and 1 both give 0.
            int resto = digito % 11;

            if (resto == 0 || resto == 1)
                retornoDV = 0;
            else
                retornoDV = 11 - resto;

            digitoVerificador = retornoDV;

            return string.Format("{0}{1}", chaveSemDV, retornoDV);
        }
    }
}
