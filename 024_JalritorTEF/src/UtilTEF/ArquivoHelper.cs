/*
 * File helpers for the TEF exchange. EscreveArquivo, ApagarDiretorio and ApagarArquivo catch every
 * exception and return silently. A failed write or delete therefore shows up only later, for
 * example as the status wait in Transacao timing out. The two line readers take the text after the
 * first '='.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;
using Evvavex.Util;

namespace Jalritor.TEF.UtilTEF
{
    internal static class ArquivoHelper
    {

        public static decimal RetornaConteudoLinhaValor(string linha)
        {
            // Reads the value as hundredths: if ConversorHelper.Decimal gives 1050 for the text
            // after '=', the result is 10.50, rounded to 2 places. A line without '=' gives
            // IndexOf -1, so the whole line is converted.
            decimal valor = ConversorHelper.Decimal(linha.Substring((linha.IndexOf('=') + 1)));
            valor = (valor / 100);
            valor = ConversorHelper.Round(valor, 2);
            return valor;
        }

        public static void EscreveArquivo(string file, StringBuilder conteudoArquivo)
        {
            try
            {
                // A null or empty path, or empty content, writes nothing and leaves any existing
                // file untouched.
                if (string.IsNullOrEmpty(file)) return;
                if (conteudoArquivo.Length == 0) return;
                 File.WriteAllText(file, conteudoArquivo.ToString());
            }
            catch (Exception)
            {
 
            }
        }

        public static void ApagarDiretorio(string Diretorio)
        {
            try
            {
                // Deletes only files directly inside the folder; subfolders stay. A missing folder
                // makes GetFiles throw, and that exception is swallowed.
                string[] arquivos = Directory.GetFiles(Diretorio);
                if (arquivos.Count() > 0)
                {
                    foreach (var arq in arquivos)
                    {
                        File.Delete(arq);
                    }
                }
            }
            catch (Exception)
            {

            }
        }

        public static void ApagarArquivo(string Arquivo)
        {
            try
            {
                if (File.Exists(Arquivo)) File.Delete(Arquivo);
            }
            catch (Exception)
            {

            }
        }

        public static String RetornaConteudoLinha(string linha, bool valor = false)
        {
            // Returns the trimmed text after the first '=', so "003-000 = 1050" gives "1050".
            return linha.Substring((linha.IndexOf('=') + 1)).Trim();
        }

    }
}
