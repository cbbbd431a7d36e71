/*
 * Holds helpers for Brazilian bank slips (boletos): bank names by number, conversion in both
 * directions between the 44-digit barcode and the 47-digit typed line, and fixed-width field
 * padding. CalcularLinhaDigitavel and CalcularCodigoBarras rebuild digit positions and check the
 * barcode's general check digit with Modulo11; CalcularLinhaDigitavel also adds a Modulo10 digit
 * per field. Both strip non-digits first and return an empty string instead of throwing on bad
 * length, a failed check or any exception.
 */
namespace Jalritor.Boleto
{
    using Evvavex.Util;
    using System;

    public static class FuncoesHelper
    {
        public static string DescricaoBanco(int NumeroBanco)
        {
            // Any number not listed falls through to an empty string; several codes (8, 33, 351,
            // 353 and 91, 136) share one name.
            switch (NumeroBanco)
            {
                case 1:
                    return "Banco do Brasil";

                case 104:
                    return "Caixa Econômica Federal";

                case 745:
                    return "CitiBank";

                case 399:
                    return "HSBC";

                case 756:
                    return "Sicoob";

                case 748:
                    return "Sicredi";

                case 8:
                case 33:
                case 351:
                case 353:
                    return "Santander";

                case 237:
                    return "Bradesco";

                case 275:
                    return "Banco Real";

                case 341:
                    return "Itau";
                case 422:
                    return "Banco Safra";
                case 41:
                    return "Banrisul";
                case 91:
                case 136:
                    return "Unicred do Brasil";
            }
            return string.Empty;
        }

        public static string CalcularLinhaDigitavel(string codigoBarra)
        {
            string numero;
            try
            {
                codigoBarra = TextoHelper.SomenteNumeros(codigoBarra);
                // 0x2c is 44, the barcode length; anything else is rejected before slicing.
                if (codigoBarra.Length != 0x2c)
                {
                    return string.Empty;
                }
                // Field 1 is barcode positions 0-3 followed by 19-23; fields 2 and 3 take 24-33
                // and 34-43, each later followed by its own Modulo10 digit.
                string campo1 = string.Format("{0}{1}{2}", TextoHelper.Substring(codigoBarra, 0, 4), TextoHelper.Substring(codigoBarra, 0x13, 1), TextoHelper.Substring(codigoBarra, 0x14, 4));
                string campo2 = string.Format("{0}{1}", TextoHelper.Substring(codigoBarra, 0x18, 5), TextoHelper.Substring(codigoBarra, 0x1d, 5));
                string campo3 = string.Format("{0}{1}", TextoHelper.Substring(codigoBarra, 0x22, 5), TextoHelper.Substring(codigoBarra, 0x27, 5));
                string dv = TextoHelper.Substring(codigoBarra, 4, 1);
                // Positions 5-18 (14 digits) become the tail of the line; if they are all zero,
                // the tail becomes "000".
                string vencimento = TextoHelper.Substring(codigoBarra, 5, 14);
                // Checks the check digit at position 4 against Modulo11 of the other 43 digits
                // (0-3 plus 5-43), so a barcode with a bad digit gives an empty result.
                if (Modulo11(TextoHelper.Substring(codigoBarra, 0, 4) + TextoHelper.Substring(codigoBarra, 5, 0x27)) != ConversorHelper.Int(dv))
                {
                    return string.Empty;
                }
                if (ConversorHelper.Long(vencimento) == 0L)
                {
                    vencimento = "000";
                }
                numero = string.Format("{0}{1}{2}{3}{4}{5}{6}{7}", new object[] { campo1, Modulo10(campo1), campo2, Modulo10(campo2), campo3, Modulo10(campo3), dv, vencimento });
            }
            catch (Exception)
            {
                return string.Empty;
            }
            return numero;
        }

        public static string CalcularCodigoBarras(string linhaDigitavel)
        {
            try
            {
                string codigoBarra;
                linhaDigitavel = TextoHelper.SomenteNumeros(linhaDigitavel);
                // 0x2f is 47, the typed-line length.
                if (linhaDigitavel.Length != 0x2f)
                {
                    return string.Empty;
                }
                // Undoes the line layout: digits 0-3, then 32-46 (check digit plus the 14-digit
                // tail), then each field without its Modulo10 digit (4-8, 10-19, 21-30).
                codigoBarra = string.Format("{0}{1}{2}{3}{4}", new object[] { TextoHelper.Substring(linhaDigitavel, 0, 4), TextoHelper.Substring(linhaDigitavel, 0x20, 15), TextoHelper.Substring(linhaDigitavel, 4, 5), TextoHelper.Substring(linhaDigitavel, 10, 10), TextoHelper.Substring(linhaDigitavel, 0x15, 10) });
                // The rebuilt barcode is returned only if its Modulo11 digit still matches.
                if (Modulo11(TextoHelper.Substring(codigoBarra, 0, 4) + TextoHelper.Substring(codigoBarra, 5, 0x27)) != ConversorHelper.Int(TextoHelper.Substring(codigoBarra, 4, 1)))
                {
                    return string.Empty;
                }
                return codigoBarra;
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }

        private static int Modulo10(string numero)
        {
            numero = TextoHelper.SomenteNumeros(numero);
            int soma = 0;
            int peso = 2;
            // Weights alternate 2,1,2,… from the rightmost digit; products above 9 are reduced to
            // their digit sum, e.g. 8*2=16 becomes 7.
            for (int i = numero.Length - 1; i >= 0; i--)
            {
                int multiplicacao = ConversorHelper.Int(TextoHelper.Substring(numero, i, 1)) * peso;
                if (multiplicacao > 9)
                {
                    multiplicacao = 1 + (multiplicacao - 10);
                }
                soma += multiplicacao;
                if (peso == 2)
                {
                    peso = 1;
                }
                else
                {
                    peso = 2;
                }
            }
            // Example "123": 3*2+2*1+1*2=10, 10-0=10, mapped to 0.
            int dv = 10 - (soma % 10);
            if (dv == 10)
            {
                dv = 0;
            }
            return dv;
        }

        private static int Modulo11(string numero)
        {
            numero = TextoHelper.SomenteNumeros(numero);
            int soma = 0;
            int peso = 2;
            int pesoMaximo = 9;
            int i = numero.Length - 1;
            // Weights run 2 to 9 from the right and then wrap to 2; e.g. "12": 2*2+1*3=7, 11-7=4.
            while (i >= 0)
            {
                soma += ConversorHelper.Int(TextoHelper.Substring(numero, i, 1)) * peso;
                if (peso < pesoMaximo)
                {
                    peso++;
                }
                else
                {
                    peso = 2;
                }
                i--;
            }
            int dv = 11 - (soma % 11);
            // Results of 10 or 11 become 0, and 0 then becomes 1, so this method never returns 0.
            if (dv > 9)
            {
                dv = 0;
            }
            if (dv == 0)
            {
                dv = 1;
            }
            return dv;
        }

        internal static string FormataCampo(this string valor, int tamanho, string caractere, AlinhametoValor alinhamento)
        {
            string str;
            valor = ConversorHelper.String(valor);
            int tam = valor.Length;
            // Values at or over the width are cut to their first tamanho characters rather than
            // padded.
            if (tam >= tamanho)
            {
                return TextoHelper.Substring(valor, 0, tamanho);
            }
            // Only the first character of caractere is used; an empty string throws there.
            // Esquerda pads on the right, so the value stays left-aligned.
            if (alinhamento == AlinhametoValor.Esquerda)
            {
                str = valor + new string(caractere[0], tamanho - tam);
            }
            else
            {
                str = new string(caractere[0], tamanho - tam) + valor;
            }
            return str;
        }

        /// <summary>
        /// Both members pass straight through to the same-named helpers in Cobranca.UtilBoleto.
        /// </summary>
        internal static string MesArquivo() => Cobranca.UtilBoleto.FuncoesHelper.MesArquivo();

        internal static string GravarArquivoDisco(string dados, string nomeArquivo, Extencion extensao) => Cobranca.UtilBoleto.FuncoesHelper.GravarArquivoDisco(dados, nomeArquivo, extensao);
    }
}
