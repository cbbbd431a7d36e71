using System;
using System.Linq;
using System.Text.RegularExpressions;

namespace Evvavex.Util
{
    /// <summary>
    /// Checks of typed-in data. The Valida* methods that return a string give "" when the value
    /// is accepted and the message to show when it is not.
    /// </summary>
    public static class ValidacoesHelper
    {
        private static readonly Regex RegexEmail = new Regex(@"^[^@\s;,]+@[^@\s;,]+\.[^@\s;,]+$", RegexOptions.Compiled);

        /// <summary>
        /// True when every address, in a list separated by ';' or ',', has the form name@domain.tld.
        /// </summary>
        public static bool ValidaEmail(string email)
        {
            if (string.IsNullOrWhiteSpace(email))
                return false;
            var enderecos = email.Split(new[] { ';', ',' }, StringSplitOptions.RemoveEmptyEntries).Select(e => e.Trim()).Where(e => e.Length > 0).ToList();
            return enderecos.Count > 0 && enderecos.All(e => RegexEmail.IsMatch(e));
        }

        public static bool ValidaSomenteNumeros(string texto)
        {
            return !string.IsNullOrEmpty(texto) && texto.All(char.IsDigit);
        }

        /// <summary>
        /// Instalment days written as whole numbers separated by '/', such as "30/60/90".
        /// </summary>
        public static bool ValidaIntervaloDias(string intervaloDias)
        {
            return !string.IsNullOrWhiteSpace(intervaloDias) && Regex.IsMatch(intervaloDias.Trim(), @"^\d+(/\d+)*$");
        }

        /// <summary>
        /// Checks the two check digits. An empty CPF is accepted unless obrigatorio.
        /// </summary>
        public static string ValidaCPF(string cpf, bool obrigatorio = false)
        {
            string numeros = TextoHelper.SomenteNumeros(cpf);
            if (numeros.Length == 0)
                return obrigatorio ? "CPF não informado." : string.Empty;
            if (numeros.Length != 11 || numeros.Distinct().Count() == 1)
                return "CPF inválido.";

            for (int posicao = 9; posicao <= 10; posicao++)
            {
                int soma = 0;
                for (int i = 0; i < posicao; i++)
                    soma += (numeros[i] - '0') * (posicao + 1 - i);
                int digito = soma * 10 % 11 % 10;
                if (numeros[posicao] - '0' != digito)
                    return "CPF inválido.";
            }
            return string.Empty;
        }

        /// <summary>
        /// Checks the two check digits. An empty CNPJ is accepted unless obrigatorio.
        /// </summary>
        public static string ValidaCNPJ(string cnpj, bool obrigatorio = false)
        {
            string numeros = TextoHelper.SomenteNumeros(cnpj);
            if (numeros.Length == 0)
                return obrigatorio ? "CNPJ não informado." : string.Empty;
            if (numeros.Length != 14 || numeros.Distinct().Count() == 1)
                return "CNPJ inválido.";

            int[] pesos = { 6, 5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2 };
            for (int posicao = 12; posicao <= 13; posicao++)
            {
                int soma = 0;
                for (int i = 0; i < posicao; i++)
                    soma += (numeros[i] - '0') * pesos[i + 13 - posicao];
                int resto = soma % 11;
                int digito = resto < 2 ? 0 : 11 - resto;
                if (numeros[posicao] - '0' != digito)
                    return "CNPJ inválido.";
            }
            return string.Empty;
        }

        /// <summary>
        /// A CFOP is four digits and starts with 1, 2 or 3 (entries) or 5, 6 or 7 (exits).
        /// </summary>
        public static string ValidaCFOP(string cfop)
        {
            string numeros = TextoHelper.SomenteNumeros(cfop);
            if (numeros.Length != 4 || "123567".IndexOf(numeros[0]) < 0)
                return string.Format("CFOP {0} inválido.", cfop);
            return string.Empty;
        }

        /// <summary>
        /// A phone number with area code: 10 or 11 digits, or 12 or 13 with the country code 55.
        /// </summary>
        public static string ValidaTelefone(string telefone)
        {
            string numeros = TextoHelper.SomenteNumeros(telefone);
            if (numeros.Length == 0)
                return "Telefone não informado.";
            bool valido = numeros.Length == 10 || numeros.Length == 11 || ((numeros.Length == 12 || numeros.Length == 13) && numeros.StartsWith("55"));
            return valido ? string.Empty : string.Format("Telefone {0} inválido. Informe o DDD e o número.", telefone);
        }

        /// <summary>
        /// True when the query holds one of the words Alter, Delete, Drop, Insert, Update or
        /// Truncate (any case), which a query typed by a user may not run. With palavraInteira the
        /// word must stand alone, so a column such as DataUpdate passes.
        /// </summary>
        public static bool ValidaOperacoesSQL(string sql, bool palavraInteira = true)
        {
            if (string.IsNullOrWhiteSpace(sql))
                return false;
            string palavras = "alter|delete|drop|insert|update|truncate";
            string padrao = palavraInteira ? @"\b(" + palavras + @")\b" : "(" + palavras + ")";
            return Regex.IsMatch(sql, padrao, RegexOptions.IgnoreCase);
        }
    }
}
