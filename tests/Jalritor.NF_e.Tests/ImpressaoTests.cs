using System;
using System.Globalization;
using System.Text;
using Jalritor.NF_e.ImpressaoNFCe;
using Xunit;

namespace Jalritor.NF_e.Tests
{
    /// <summary>
    /// The DANFE NFC-e as PDF through the ReportViewer stand-in (the PDF printer option of the PDV).
    /// </summary>
    public class ImpressaoTests : IDisposable
    {
        private readonly CultureInfo _cultura = CultureInfo.CurrentCulture;

        public ImpressaoTests()
        {
            CultureInfo.CurrentCulture = new CultureInfo("pt-BR");
        }

        public void Dispose()
        {
            CultureInfo.CurrentCulture = _cultura;
        }

        [Fact]
        public void DanfeNFCeEmPDF()
        {
            var nota = NotaTeste.Nota("65");
            new EnvioNFCe().GerarNFCe_4_00(nota, NotaTeste.Certificado());

            var relatorio = new ImpressaoPDF().Imprimir(nota, false, false);

            var pdf = relatorio.LocalReport.Render("PDF");
            var texto = Encoding.GetEncoding("ISO-8859-1").GetString(pdf);
            Assert.StartsWith("%PDF", texto);
            Assert.Contains("ARROZ TIPO 1 5KG", texto);
            Assert.Contains(nota.Ide_ChaveAcessoNFe + " | Dinheiro | 21,00", texto);
            Assert.Contains("EMITIDA EM AMBIENTE DE HOMOLOGA", texto);
        }

        [Fact]
        public void DanfeNFCeSemDescontosDosProdutosQuandoConfigurado()
        {
            var nota = NotaTeste.Nota("65");
            new EnvioNFCe().GerarNFCe_4_00(nota, NotaTeste.Certificado());
            nota.ListaItens[0].Prod_ValorTotalDesconto = 1.37m;

            var comDesconto = Encoding.UTF8.GetString(new ImpressaoPDF().Imprimir(nota, false, false).LocalReport.Render("TEXT"));
            nota.NaoImprimirDescontosProdutosDanfeNfce = true;
            var semDesconto = Encoding.UTF8.GetString(new ImpressaoPDF().Imprimir(nota, false, false).LocalReport.Render("TEXT"));

            Assert.Contains("1,37", comDesconto);
            Assert.DoesNotContain("1,37", semDesconto);
        }
    }
}
