// Stand-in for the CronExpressionDescriptor package (not served by NuGet here): only
// ExpressionDescriptor.GetDescription, the member Evvavex.Crontab calls. It describes a cron
// expression of 5 fields (minute hour day month weekday) or 6 (seconds first) in Portuguese.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace CronExpressionDescriptor
{
    public static class ExpressionDescriptor
    {
        private static readonly string[] Meses = { "", "janeiro", "fevereiro", "março", "abril", "maio", "junho", "julho", "agosto", "setembro", "outubro", "novembro", "dezembro" };
        private static readonly string[] DiasSemana = { "domingo", "segunda-feira", "terça-feira", "quarta-feira", "quinta-feira", "sexta-feira", "sábado", "domingo" };
        private static readonly string[] NomesMeses = { "JAN", "FEB", "MAR", "APR", "MAY", "JUN", "JUL", "AUG", "SEP", "OCT", "NOV", "DEC" };
        private static readonly string[] NomesDias = { "SUN", "MON", "TUE", "WED", "THU", "FRI", "SAT" };

        /// <summary>
        /// For example "0 8 * * 1-5" gives "Às 08:00, de segunda-feira a sexta-feira" and
        /// "*/15 * * * *" gives "A cada 15 minutos". A malformed expression throws FormatException.
        /// </summary>
        public static string GetDescription(string expression)
        {
            if (string.IsNullOrWhiteSpace(expression))
                throw new FormatException("Expressão cron vazia.");

            string[] campos = expression.Trim().Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
            if (campos.Length == 5)
                campos = new[] { "0" }.Concat(campos).ToArray();
            if (campos.Length != 6)
                throw new FormatException("Uma expressão cron tem 5 ou 6 campos.");

            string segundos = campos[0], minutos = campos[1], horas = campos[2];
            string dia = campos[3], mes = Nomes(campos[4], NomesMeses, 1), semana = Nomes(campos[5], NomesDias, 0);
            Validar(segundos, 0, 59); Validar(minutos, 0, 59); Validar(horas, 0, 23);
            Validar(dia, 1, 31); Validar(mes, 1, 12); Validar(semana, 0, 7);

            var partes = new List<string>();
            if (Simples(segundos) && Simples(minutos) && Simples(horas))
            {
                string hora = int.Parse(horas).ToString("00") + ":" + int.Parse(minutos).ToString("00");
                if (segundos != "0")
                    hora += ":" + int.Parse(segundos).ToString("00");
                partes.Add("Às " + hora);
            }
            else
            {
                if (segundos != "0")
                    partes.Add(Campo(segundos, "segundo", "segundos", v => v));
                if (!(minutos == "*" && segundos != "0"))
                    partes.Add(Campo(minutos, "minuto", "minutos", v => v));
                if (horas != "*")
                    partes.Add(Campo(horas, "hora", "horas", v => v.PadLeft(2, '0') + ":00"));
            }

            if (dia != "*" && dia != "?")
                partes.Add(Campo(dia, "dia", "dias", v => v, "no dia ", "do mês"));
            if (semana != "*" && semana != "?")
                partes.Add(Campo(semana, "dia da semana", "dias da semana", v => DiasSemana[int.Parse(v)], "", ""));
            if (mes != "*")
                partes.Add(Campo(mes, "mês", "meses", v => Meses[int.Parse(v)], "em ", ""));

            string texto = string.Join(", ", partes.Where(p => p.Length > 0));
            return char.ToUpper(texto[0], CultureInfo.InvariantCulture) + texto.Substring(1);
        }

        private static bool Simples(string campo)
        {
            return campo.All(char.IsDigit);
        }

        private static string Nomes(string campo, string[] nomes, int primeiro)
        {
            string resultado = campo.ToUpperInvariant();
            for (int i = 0; i < nomes.Length; i++)
                resultado = resultado.Replace(nomes[i], (i + primeiro).ToString(CultureInfo.InvariantCulture));
            return resultado;
        }

        private static void Validar(string campo, int minimo, int maximo)
        {
            foreach (string item in campo.Split(','))
            {
                string[] passo = item.Split('/');
                if (passo.Length > 2 || (passo.Length == 2 && !Numero(passo[1], 1, int.MaxValue)))
                    throw new FormatException("Campo cron inválido: " + campo);
                if (passo[0] == "*" || passo[0] == "?")
                    continue;
                string[] faixa = passo[0].Split('-');
                if (faixa.Length > 2 || faixa.Any(v => !Numero(v, minimo, maximo)))
                    throw new FormatException("Campo cron inválido: " + campo);
            }
        }

        private static bool Numero(string texto, int minimo, int maximo)
        {
            int valor;
            return int.TryParse(texto, NumberStyles.None, CultureInfo.InvariantCulture, out valor) && valor >= minimo && valor <= maximo;
        }

        private static string Campo(string campo, string singular, string plural, Func<string, string> nome, string prefixo = "", string sufixo = null)
        {
            sufixo = sufixo ?? string.Empty;
            var itens = new List<string>();
            foreach (string item in campo.Split(','))
            {
                string[] passo = item.Split('/');
                string baseCampo = passo[0];
                if (passo.Length == 2)
                {
                    string texto = "a cada " + passo[1] + " " + (passo[1] == "1" ? singular : plural);
                    if (baseCampo != "*" && baseCampo != "?")
                        texto += baseCampo.Contains("-") ? ", entre " + Faixa(baseCampo, nome) : ", a partir de " + nome(baseCampo);
                    itens.Add(texto);
                }
                else if (baseCampo == "*" || baseCampo == "?")
                    itens.Add("a cada " + singular);
                else if (baseCampo.Contains("-"))
                    itens.Add(prefixo + "de " + Faixa(baseCampo, nome).Replace(" e ", " a "));
                else
                    itens.Add(prefixo + (prefixo.Length == 0 && singular == "minuto" ? "no minuto " : prefixo.Length == 0 && singular == "hora" ? "às " : prefixo.Length == 0 && singular == "segundo" ? "no segundo " : "") + nome(baseCampo));
            }
            string resultado = itens.Count > 1 ? string.Join(", ", itens.Take(itens.Count - 1)) + " e " + itens.Last() : itens[0];
            return sufixo.Length > 0 && !resultado.StartsWith("a cada", StringComparison.Ordinal) ? resultado + " " + sufixo : resultado;
        }

        private static string Faixa(string faixa, Func<string, string> nome)
        {
            string[] limites = faixa.Split('-');
            return nome(limites[0]) + " e " + nome(limites[1]);
        }
    }
}
