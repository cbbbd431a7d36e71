using System;
using System.Globalization;
using System.Text;

namespace Evvavex.Util
{
    /// <summary>
    /// Writes values as text for screens, reports, SQL (style 103, dd/MM/yyyy) and the fiscal and
    /// bank layouts, the Brazilian way: "1.234,56", "31/12/2024", "000.000.000-00".
    /// </summary>
    public abstract class FormatHelper
    {
        private static CultureInfo Cultura => ConversorHelper.CulturaBrasil;

        /// <summary>
        /// Date layouts. The day-first ones all give dd/MM/yyyy, as SQL Server style 103 reads it.
        /// </summary>
        public enum FormatData
        {
            DiaMesAno,
            diaMesAno,
            Data,
            DataCurta,
            DataPadrao,
            DD_MM_YYYY,
            FormatDataSemHoras,
            DB_DatabaseTime,
            Normal_2digitos,
            yyyy_MM_dd,
            YYYY_MM_DD,
            yyyy_MM_dd_ComHyfen,
            SicrediDate,
            yyyyMMdd
        }

        /// <summary>
        /// Time layouts, for DataHora (date and time) and Hora (time alone).
        /// </summary>
        public enum FormatHoraMinuto
        {
            Normal,
            Nao,
            Date,
            HoraMinutoSegundo,
            HH_MM_SS,
            HoraLonga,
            HoraMinuto,
            HM,
            HH_MM,
            FORMAT_HH_MM,
            HORA_MINUTO,
            FormatHoraMinuto,
            ApenasHoraMinuto,
            SemSegundo,
            Sem,
            HHMM,
            hhmm_12hrs,
            DiaHoraMinutoSegundoDDMMYYYYHHMMSSNotSpace
        }

        private static string Mascara(FormatData formato)
        {
            switch (formato)
            {
                case FormatData.Normal_2digitos: return "dd/MM/yy";
                case FormatData.yyyy_MM_dd:
                case FormatData.YYYY_MM_DD:
                case FormatData.yyyy_MM_dd_ComHyfen:
                case FormatData.SicrediDate: return "yyyy-MM-dd";
                case FormatData.yyyyMMdd: return "yyyyMMdd";
                default: return "dd/MM/yyyy";
            }
        }

        private static string MascaraHora(FormatHoraMinuto formato)
        {
            switch (formato)
            {
                case FormatHoraMinuto.HoraMinuto:
                case FormatHoraMinuto.HM:
                case FormatHoraMinuto.HH_MM:
                case FormatHoraMinuto.FORMAT_HH_MM:
                case FormatHoraMinuto.HORA_MINUTO:
                case FormatHoraMinuto.FormatHoraMinuto:
                case FormatHoraMinuto.ApenasHoraMinuto:
                case FormatHoraMinuto.SemSegundo:
                case FormatHoraMinuto.Sem:
                case FormatHoraMinuto.HHMM: return "HH:mm";
                case FormatHoraMinuto.hhmm_12hrs: return "hh:mm";
                default: return "HH:mm:ss";
            }
        }

        /// <summary>
        /// Today's date as dd/MM/yyyy, or in the layout given.
        /// </summary>
        public static string Data(FormatData formato = FormatData.DiaMesAno)
        {
            return Data(DateTime.Now, formato);
        }

        /// <summary>
        /// A date (DateTime or text that ConversorHelper.Date reads) in the layout given; an empty
        /// or unreadable value gives "".
        /// </summary>
        public static string Data(object data, FormatData formato = FormatData.DiaMesAno)
        {
            DateTime? valor = ConversorHelper.DateNull(data);
            return valor.HasValue ? valor.Value.ToString(Mascara(formato), Cultura) : string.Empty;
        }

        public static string DataHora(FormatHoraMinuto formato = FormatHoraMinuto.Normal)
        {
            return DataHora(DateTime.Now, formato);
        }

        /// <summary>
        /// A date and time as dd/MM/yyyy HH:mm:ss, or dd/MM/yyyy HH:mm for the hour-and-minute
        /// layouts, or ddMMyyyyHHmmss for DiaHoraMinutoSegundoDDMMYYYYHHMMSSNotSpace.
        /// </summary>
        public static string DataHora(object data, FormatHoraMinuto formato = FormatHoraMinuto.Normal)
        {
            DateTime? valor = ConversorHelper.DateNull(data);
            if (!valor.HasValue)
                return string.Empty;
            if (formato == FormatHoraMinuto.DiaHoraMinutoSegundoDDMMYYYYHHMMSSNotSpace)
                return valor.Value.ToString("ddMMyyyyHHmmss", Cultura);
            return valor.Value.ToString("dd/MM/yyyy " + MascaraHora(formato), Cultura);
        }

        /// <summary>
        /// The time of a date (or of a text such as "14:30"), as HH:mm by default or HH:mm:ss for
        /// HoraLonga.
        /// </summary>
        public static string Hora(object data, FormatHoraMinuto formato = FormatHoraMinuto.HoraMinuto)
        {
            DateTime? valor = ConversorHelper.DateNull(data);
            if (!valor.HasValue && data != null)
            {
                TimeSpan hora;
                string texto = data.ToString().Trim();
                if (TimeSpan.TryParse(texto, CultureInfo.InvariantCulture, out hora) && hora < TimeSpan.FromDays(1))
                    valor = DateTime.Today.Add(hora);
            }
            return valor.HasValue ? valor.Value.ToString(MascaraHora(formato), Cultura) : string.Empty;
        }

        /// <summary>
        /// A number with group separators and between casasMinimas and casasMaximas decimals,
        /// rounded half away from zero: Valor(1234.5) gives "1.234,50", Valor(1.2345, 2, 4) gives
        /// "1,2345" and Valor(1.2, 2, 4) gives "1,20".
        /// </summary>
        public static string Valor(object valor, int casasMinimas = 2, int casasMaximas = 2)
        {
            if (casasMaximas < casasMinimas)
                casasMaximas = casasMinimas;
            decimal numero = ConversorHelper.Round(ConversorHelper.Decimal(valor), casasMaximas);
            return numero.ToString(FormatoStringValor(casasMinimas, casasMaximas), Cultura);
        }

        /// <summary>
        /// The .NET format string Valor uses: FormatoStringValor(2, 4) is "#,##0.00##".
        /// </summary>
        public static string FormatoStringValor(int casasMinimas, int casasMaximas)
        {
            if (casasMaximas < casasMinimas)
                casasMaximas = casasMinimas;
            string formato = "#,##0";
            if (casasMaximas > 0)
                formato += "." + new string('0', casasMinimas) + new string('#', casasMaximas - casasMinimas);
            return formato;
        }

        /// <summary>
        /// A number with a fixed count of decimals, no group separator and the separator given, as
        /// XML and bank layouts want it: (1234.5, 2, '.') gives "1234.50" and (1234.5, 2, ',')
        /// "1234,50". The separator '\0' leaves it out, so the digits carry implied decimals:
        /// "123450".
        /// </summary>
        public static string ValorDecimalToString(object valor, int casasDecimais = 2, char separador = ',')
        {
            string texto = ConversorHelper.Round(ConversorHelper.Decimal(valor), casasDecimais).ToString("F" + casasDecimais, CultureInfo.InvariantCulture);
            return separador == '.' ? texto : texto.Replace(".", separador == '\0' ? string.Empty : separador.ToString());
        }

        public static string ValorDecimalToString(object valor, int casasDecimais, string separador)
        {
            return ValorDecimalToString(valor, casasDecimais, string.IsNullOrEmpty(separador) ? '\0' : separador[0]);
        }

        /// <summary>
        /// The value rounded half away from zero to casasMaximas places and carrying at least
        /// casasMinimas of them, so ValorDecimal(1234.5, 2, 2) is 1234.50 and prints as such.
        /// </summary>
        public static decimal ValorDecimal(decimal valor, int casasMinimas, int casasMaximas)
        {
            if (casasMaximas < casasMinimas)
                casasMaximas = casasMinimas;
            string formato = "0." + new string('0', casasMinimas) + new string('#', casasMaximas - casasMinimas);
            return decimal.Parse(ConversorHelper.Round(valor, casasMaximas).ToString(formato, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Two places by the ABNT rule, as ConversorHelper.DecimalABNT.
        /// </summary>
        public static decimal ValorDecimalABNT(decimal valor)
        {
            return ConversorHelper.DecimalABNT(valor);
        }

        /// <summary>
        /// A time of day (TimeSpan, DateTime or text) as HH:mm; no value gives "".
        /// </summary>
        public static string HoraMinuto(object hora)
        {
            return HoraDoDia(hora, "HH:mm");
        }

        public static string HoraMinutoSegundo(object hora)
        {
            return HoraDoDia(hora, "HH:mm:ss");
        }

        private static string HoraDoDia(object hora, string mascara)
        {
            if (hora is TimeSpan tempo)
                return DateTime.Today.Add(tempo).ToString(mascara, Cultura);
            return Hora(hora, mascara == "HH:mm" ? FormatHoraMinuto.HoraMinuto : FormatHoraMinuto.HoraLonga);
        }

        /// <summary>
        /// Minutes written as hours and minutes: 90 gives "01:30", 605 gives "10:05".
        /// </summary>
        public static string MinutosEmHoras(decimal minutos)
        {
            long total = (long)Math.Round(Math.Abs(minutos), MidpointRounding.AwayFromZero);
            return string.Format("{0}{1:00}:{2:00}", minutos < 0 ? "-" : string.Empty, total / 60, total % 60);
        }

        private static string Mascarar(string texto, string mascara)
        {
            string numeros = TextoHelper.SomenteNumeros(texto);
            int digitos = 0;
            foreach (char c in mascara)
                if (c == '0') digitos++;
            if (numeros.Length > digitos)
                return texto;
            numeros = numeros.PadLeft(digitos, '0');

            var resultado = new StringBuilder();
            int i = 0;
            foreach (char c in mascara)
                resultado.Append(c == '0' ? numeros[i++] : c);
            return resultado.ToString();
        }

        public static string CPF(string cpf)
        {
            return string.IsNullOrWhiteSpace(cpf) ? string.Empty : Mascarar(cpf, "000.000.000-00");
        }

        public static string CNPJ(string cnpj)
        {
            return string.IsNullOrWhiteSpace(cnpj) ? string.Empty : Mascarar(cnpj, "00.000.000/0000-00");
        }

        /// <summary>
        /// Eleven digits or fewer are a CPF, more a CNPJ.
        /// </summary>
        public static string CPF_CNPJ(string documento)
        {
            if (string.IsNullOrWhiteSpace(documento))
                return string.Empty;
            return TextoHelper.SomenteNumeros(documento).Length <= 11 ? CPF(documento) : CNPJ(documento);
        }

        public static string CEP(string cep)
        {
            return string.IsNullOrWhiteSpace(cep) ? string.Empty : Mascarar(cep, "00000-000");
        }

        /// <summary>
        /// (00) 0000-0000 for ten digits, (00) 00000-0000 for eleven, 0000-0000 or 00000-0000
        /// without area code; any other length is returned as given.
        /// </summary>
        public static string Telefone(string telefone)
        {
            string numeros = TextoHelper.SomenteNumeros(telefone);
            switch (numeros.Length)
            {
                case 8: return Mascarar(numeros, "0000-0000");
                case 9: return Mascarar(numeros, "00000-0000");
                case 10: return Mascarar(numeros, "(00) 0000-0000");
                case 11: return Mascarar(numeros, "(00) 00000-0000");
                default: return telefone ?? string.Empty;
            }
        }

        public static string RemoveZerosEsquerda(string texto)
        {
            return texto == null ? string.Empty : texto.TrimStart('0');
        }

        public static string RemoveZerosDireita(string texto)
        {
            return texto == null ? string.Empty : texto.TrimEnd('0');
        }
    }
}
