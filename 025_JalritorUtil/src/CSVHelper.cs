using System;
using System.Data;
using System.Linq;
using System.Text;

namespace Jalritor.Util
{
    /// <summary>
    /// CSV files: written from a table, told apart from other text, and marked as UTF-8 so that
    /// spreadsheet programs read their accents.
    /// </summary>
    public static class CSVHelper
    {
        private const char Separador = ';';
        private static readonly byte[] Bom = Encoding.UTF8.GetPreamble();

        /// <summary>
        /// The table's column names, then one line per row, fields separated by ';' and quoted
        /// where they hold a separator, a quote or a line break; UTF-8 with its byte order mark.
        /// </summary>
        public static byte[] MontaCSV(DataTable dados)
        {
            var csv = new StringBuilder();
            csv.AppendLine(string.Join(Separador.ToString(), dados.Columns.Cast<DataColumn>().Select(c => Campo(c.ColumnName))));
            foreach (DataRow linha in dados.Rows)
                csv.AppendLine(string.Join(Separador.ToString(), linha.ItemArray.Select(v => Campo(Convert.ToString(v)))));
            return AdicionaBOM(Encoding.UTF8.GetBytes(csv.ToString()));
        }

        /// <summary>
        /// True when the bytes are text of more than one field per line, separated by ';' or ',',
        /// with the same number of fields on every line.
        /// </summary>
        public static bool VerificaArquivoCSV(byte[] arquivo)
        {
            if (arquivo == null || arquivo.Length == 0 || arquivo.Contains((byte)0))
                return false;

            string[] linhas = Encoding.UTF8.GetString(arquivo).Split(new[] { "\r\n", "\n" }, StringSplitOptions.RemoveEmptyEntries);
            if (linhas.Length == 0)
                return false;

            foreach (char separador in new[] { ';', ',' })
            {
                int campos = linhas[0].Split(separador).Length;
                if (campos > 1 && linhas.All(l => l.Split(separador).Length == campos))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// The bytes with the UTF-8 byte order mark in front, unless they already start with it.
        /// </summary>
        public static byte[] AdicionaBOM(byte[] arquivo)
        {
            if (arquivo.Take(Bom.Length).SequenceEqual(Bom))
                return arquivo;
            return Bom.Concat(arquivo).ToArray();
        }

        private static string Campo(string valor)
        {
            if (valor.IndexOfAny(new[] { Separador, '"', '\r', '\n' }) < 0)
                return valor;
            return "\"" + valor.Replace("\"", "\"\"") + "\"";
        }
    }
}
