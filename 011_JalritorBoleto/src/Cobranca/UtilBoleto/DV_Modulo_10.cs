/*
 * Computes a modulo-10 check digit for a numeric string. Digits are weighted 2, 1, 2, … starting
 * from the rightmost and summed, and the result is 10 minus the sum's remainder, or 0 when that
 * remainder is 0. The two methods differ only in how they reduce a product above 9.
 */
using Evvavex.Util;

namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
    internal class DV_Modulo_10
    {
        /// <summary>
        /// Example: "12" gives 2*2=4 and 1*1=1, a sum of 5, so the method returns 10-5=5. A string
        /// that fails double.TryParse returns 0 without any digit work.
        /// </summary>
        public int LinhaDigitavel(string Numero)
        {
            int m_Fator = 2, m_Parcial10, m_Digito = 0, m_Caracter;
            double d = 0;
            if (!double.TryParse(Numero, out d)) { return 0; }

            for (int m_Contador = Numero.Length - 1; m_Contador >= 0; m_Contador += -1)
            {
                m_Caracter = ConversorHelper.Int(Numero.Substring(m_Contador, 1)) * m_Fator;
                if (m_Caracter > 9)
                    m_Caracter = ConversorHelper.Int(m_Caracter.ToString().Substring(0, 1)) + ConversorHelper.Int(m_Caracter.ToString().Substring(1, 1));
                m_Digito = m_Digito + m_Caracter;
                // The weight alternates after each digit, so the rightmost digit always gets
                // weight 2.
                m_Fator = m_Fator == 2 ? 1 : 2;
            }

            // A sum of 30 leaves a remainder of 0 and returns 0, not 10, so the result stays a
            // single digit from 0 to 9.
            m_Parcial10 = m_Digito % 10;
            switch (m_Parcial10)
            {
                case 0:
                    return 0;
                default:
                    return 10 - m_Parcial10;
            }
        }

        public int LinhaDigitavel_Banrisul(string Numero)
        {
            int m_Fator = 2, m_Parcial10, m_Digito = 0, m_Caracter;
            double d = 0;
            if (!double.TryParse(Numero, out d)) { return 0; }

            for (int m_Contador = Numero.Length - 1; m_Contador >= 0; m_Contador += -1)
            {
                m_Caracter = ConversorHelper.Int(Numero.Substring(m_Contador, 1)) * m_Fator;
                if (m_Caracter > 9)
                    m_Caracter = m_Caracter - 9;
                m_Digito = m_Digito + m_Caracter;
                m_Fator = m_Fator == 2 ? 1 : 2;
            }

            m_Parcial10 = m_Digito % 10;
            switch (m_Parcial10)
            {
                case 0:
                    return 0;
                default:
                    return 10 - m_Parcial10;
            }
        }
    }
}
