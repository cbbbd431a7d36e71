using System;
using System.Linq;

namespace Jalritor.Boleto.Tests
{
    /// <summary>
    /// The FEBRABAN check-digit rules and due-date factor, worked out here apart from the code
    /// under test.
    /// </summary>
    static class Febraban
    {
        // Bar code check digit: weights 2..9 from the right; 11 - remainder, with 0, 10 and 11 giving 1.
        public static int Modulo11CodigoBarras(string digitos)
        {
            int soma = 0, peso = 2;
            foreach (char c in digitos.Reverse())
            {
                soma += (c - '0') * peso;
                peso = peso == 9 ? 2 : peso + 1;
            }
            int dv = 11 - soma % 11;
            return dv == 0 || dv > 9 ? 1 : dv;
        }

        // Digitable line field check digit: weights 2,1 from the right, products over 9 add their digits.
        public static int Modulo10(string digitos)
        {
            int soma = 0, peso = 2;
            foreach (char c in digitos.Reverse())
            {
                int p = (c - '0') * peso;
                soma += p / 10 + p % 10;
                peso = peso == 2 ? 1 : 2;
            }
            return (10 - soma % 10) % 10;
        }

        // Days from 07/10/1997; from 22/02/2025 (day 10000) the factor starts again at 1000.
        public static int FatorVencimento(DateTime vencimento)
        {
            int dias = (vencimento.Date - new DateTime(1997, 10, 7)).Days;
            return dias > 9999 ? dias - 9000 : dias;
        }
    }
}
