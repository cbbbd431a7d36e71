/*
 * Renders the DANFSe for one issued test invoice and checks the result. The bytes are read as text
 * to find the PDF header and two field values. The test then checks that a copy was saved at the
 * path the invoice's PDF field holds afterwards.
 */
using System;
using System.IO;
using System.Text;
using Jalritor.NFS_e.Entidade;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>The DANFSe of an issued invoice: rendered as PDF from the invoice's data and saved under the invoice's PDF folder.</summary>
    public class DanfseTests
    {
        [Fact]
        public void DanfseDaNotaEmitidaSaiEmPdfComOsDadosDaNotaESalvaUmaCopia()
        {
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "9001";
            nfse.Codigo_Verificacao = "AB12CD";
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            nfse.ArquivoPDF = Path.Combine(Path.GetTempPath(), "danfse_" + Guid.NewGuid().ToString("N"));
            var servico = new SIS_ServicoNFSe { Provedor = Provedor.SpeedGov_1_0, NomePrefeitura = "PREFEITURA DE TESTE" };

            var pdf = new DanfseNFSe(nfse, servico).GerarDanfse().ToArray();

            // Latin-1 maps each byte to exactly one character, so ASCII text inside the PDF can be
            // searched with plain string checks.
            var texto = Encoding.GetEncoding("ISO-8859-1").GetString(pdf);
            Assert.StartsWith("%PDF", texto);
            Assert.Contains("9001", texto);
            Assert.Contains("TOMADORA TESTE SA", texto);
            Assert.True(File.Exists(nfse.ArquivoPDF));
            // The PDF field started as a temp folder name and now holds the saved file's path,
            // named from the invoice number 9001.
            Assert.EndsWith("nfse_9001_1.pdf", nfse.ArquivoPDF);
        }
    }
}
