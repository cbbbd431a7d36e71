using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

namespace Jalritor.NF_e.Tests
{
    /// <summary>
    /// The CUPS printer PDF, which writes each job as a PDF in ~/PDF.
    /// </summary>
    internal static class ImpressoraPdf
    {
        /// <summary>
        /// The text of the PDFs the printer wrote while the action ran (which are then deleted), its
        /// lines joined by a space.
        /// </summary>
        public static string Impresso(Action acao)
        {
            var pasta = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF");
            Func<string[]> arquivos = () => Directory.Exists(pasta) ? Directory.GetFiles(pasta, "*.pdf") : new string[0];
            var anteriores = arquivos();
            acao();
            var limite = DateTime.Now.AddSeconds(60);
            do
            {
                System.Threading.Thread.Sleep(500);
            } while (Executar("lpstat", "-o PDF").Trim() != "" && DateTime.Now < limite);
            var novos = arquivos().Except(anteriores).OrderBy(File.GetLastWriteTime).ToList();
            var texto = string.Concat(novos.Select(a => Executar("pdftotext", "\"" + a + "\" -")));
            novos.ForEach(File.Delete);
            return Regex.Replace(texto, @"\s+", " ");
        }

        private static string Executar(string programa, string argumentos)
        {
            using (var processo = Process.Start(new ProcessStartInfo(programa, argumentos) { RedirectStandardOutput = true, StandardOutputEncoding = System.Text.Encoding.UTF8, UseShellExecute = false }))
            {
                var saida = processo.StandardOutput.ReadToEnd();
                processo.WaitForExit();
                return saida;
            }
        }
    }
}
