/*
 * Computes the modulo-11 check digit of a 43-digit access key and appends it, returning the
 * 44-character key plus the digit separately.
 */
using System;

namespace Jalritor.MDF_e.UtilMDFe
{
    public class ManifestoHelper
    {
        public static string GerarChaveCompleta(string chaveSemDV, out int digitoVerificador)
        {
            digitoVerificador = 0;
            // Any other length returns an empty string, with the digit left at 0.
            if (chaveSemDV.Length != 43)
                return string.Empty;

            int peso = 0;
            int[] base10 = new[] { 2, 3, 4, 5, 6, 7, 8, 9 };
            int totalBase10 = 0;

            //Percorrendo todos os digitos do final para o inicio para multiplicar por um numero do base10.
            for (int i = chaveSemDV.Length - 1; i >= 0; i--)
            {
                // A non-digit character makes Convert.ToInt16 throw a FormatException.
                int digitoAtual = Convert.ToInt16(chaveSemDV[i].ToString());
                int digitoBase10 = base10[peso];
                int digitoMultiplicado = digitoAtual * digitoBase10;

                // Weights run 2 through 9 starting from the rightmost digit, then wrap back to 2.
                peso++;
                if (peso == base10.Length)
                    peso = 0;

                totalBase10 += digitoMultiplicado;
            }

            int digVerificador = 0;
            int resto = totalBase10 % 11;
            // For example, a total of 123 leaves 123 % 11 = 2, so the digit is 11 - 2 = 9; a
            // remainder of 0 or 1 gives 0.
            if (resto == 0 || resto == 1)
                digVerificador = 0;
            else
                digVerificador = 11 - resto;

            digitoVerificador = digVerificador;
            return string.Format("{0}{1}", chaveSemDV, digVerificador);
        }
    }
}
