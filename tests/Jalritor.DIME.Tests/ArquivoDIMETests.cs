/*
 * Checks the DIME text file that ArquivoDIME writes from a filled Dime. ContextoWeb provides
 * HttpContext.Current and a temp application folder. GerarArquivo writes the file under that
 * folder and returns the Dime with NomeArquivo set, and the tests then read the file back line by
 * line. The web context has to be set before GerarArquivo runs, because the file's place comes
 * from the application's path.
 */
using System;
using System.IO;
using System.Web;
using System.Web.Hosting;
using Jalritor.DIME.Entidade;
using Xunit;

namespace Jalritor.DIME.Tests
{
    public class ArquivoDIMETests
    {
        /// <summary>
        /// A web context for the ERP's request: the application's folder and virtual root, which
        /// HttpRuntime reads from the domain's data, and a request in HttpContext.Current.
        /// </summary>
        private static string ContextoWeb()
        {
            // Each call makes a new Guid-named folder, so each test's Arquivos/DIME output stays
            // apart and no test reads another's file.
            var pasta = Path.Combine(Path.GetTempPath(), "dime_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(pasta);
            // The trailing separator marks the value as a directory path that files can be
            // combined under.
            AppDomain.CurrentDomain.SetData(".appPath", pasta + Path.DirectorySeparatorChar);
            AppDomain.CurrentDomain.SetData(".appVPath", "/");
            // These domain values are the ones HttpRuntime reads when no real host has set them,
            // so they must be in place before the HttpContext below is built.
            AppDomain.CurrentDomain.SetData(".appDomain", "*");
            AppDomain.CurrentDomain.SetData(".hostingVirtualPath", "/");
            AppDomain.CurrentDomain.SetData(".hostingInstallDir", pasta);
            HttpContext.Current = new HttpContext(new SimpleWorkerRequest("default.aspx", "", new StringWriter()));
            return pasta;
        }

        /// <summary>
        /// The DIME file of a period with its accountant (20), taxpayer (21) and one entry CFOP (22):
        /// written under the application's Arquivos/DIME folder, fixed-width, values in cents,
        /// closed by the record count (98) and the line count with the fixed file field (99).
        /// </summary>
        [Fact]
        public void ArquivoDoPeriodoComRegistrosDeTamanhoFixo()
        {
            var pasta = ContextoWeb();
            var dime = new Dime
            {
                Contador = new DadosContabilista { CPF = "12345678909", Nome = "CONTADOR TESTE", DataHora = "05032024" },
                Contribuinte = new DadosEmpresa { NumeroInscricao = "251234567", NomeContribuinte = "EMPRESA TESTE LTDA", PeriodoReferencia = "202403", QuantidadeTrabalhadores = "7" }
            };
            // A single entry line gives exactly one record 22, and the record count checked in 98
            // depends on that.
            dime.listValoresEntrada.Add(new ValoresFiscaisEntrada { CFOP = "1.102", ValorContabil = 1500.5m, ValorBaseCalculo = 1500.5m, ValorImpostoCreditado = 255.09m });

            // GerarArquivo returns the Dime it worked on, and NomeArquivo holds the folder and
            // file name under the application path.
            dime = new ArquivoDIME(dime).GerarArquivo();

            Assert.Equal("Arquivos/DIME", dime.NomeArquivo.Path);
            // The period 202403 taken from the taxpayer's data names the file.
            Assert.Equal("ArquivoDIME_202403.txt", dime.NomeArquivo.Nome);
            var linhas = File.ReadAllLines(Path.Combine(pasta, "Arquivos", "DIME", dime.NomeArquivo.Nome));
            Assert.Equal(5, linhas.Length);
            // The name is padded with spaces to its 50-character field, and six zeros follow the
            // date that DataHora gives.
            Assert.Equal("20  12345678909" + "CONTADOR TESTE".PadRight(50) + "05032024000000", linhas[0]);
            Assert.StartsWith("2100251234567" + "EMPRESA TESTE LTDA".PadRight(50) + "202403", linhas[1]);
            // The worker count 7 closes record 21 as the five-digit 00007.
            Assert.EndsWith("00007", linhas[1]);
            // Each value is written in cents over 17 digits, so 1500.5 becomes 150050, shown as
            // 00000000000150050, and 255.09 becomes 25509. The prefix ends with the CFOP's digits
            // without their dot.
            Assert.StartsWith("220101102" + "00000000000150050" + "00000000000150050" + "00000000000025509", linhas[2]);
            // Records 20, 21 and 22 give the count 00003, so 98 and 99 are not counted.
            Assert.Equal("98  00003", linhas[3]);
            // The file has five lines, which gives 00005 here.
            Assert.Equal("99  0000500001", linhas[4]);
        }

        [Fact]
        public void NomesComMaisDe50CaracteresSaoCortadosNoSeuCampo()
        {
            var pasta = ContextoWeb();
            // Both names run past 50 characters, so each field can hold only the first 50.
            string contador = "CONTADOR COM UM NOME BEM MAIS LONGO QUE O CAMPO DE CINQUENTA", empresa = "EMPRESA COM UMA RAZAO SOCIAL MAIS LONGA QUE O CAMPO DE CINQUENTA LTDA";
            var dime = new Dime
            {
                Contador = new DadosContabilista { CPF = "12345678909", Nome = contador, DataHora = "05032024" },
                Contribuinte = new DadosEmpresa { NumeroInscricao = "251234567", NomeContribuinte = empresa, PeriodoReferencia = "202403", QuantidadeTrabalhadores = "7" }
            };

            dime = new ArquivoDIME(dime).GerarArquivo();

            var linhas = File.ReadAllLines(Path.Combine(pasta, "Arquivos", "DIME", dime.NomeArquivo.Nome));
            // The cut name fills the field exactly, so the date still starts right after it.
            Assert.Equal("20  12345678909" + contador.Substring(0, 50) + "05032024000000", linhas[0]);
            Assert.StartsWith("2100251234567" + empresa.Substring(0, 50) + "202403", linhas[1]);
        }
    }
}
