using System.Data;
using System.Linq;
using Jalritor.NF_e.Tests;
using Jalritor.Util.Forms.Impressao;
using Microsoft.Reporting.WebForms;
using Xunit;

namespace Jalritor.Util.Forms.Tests
{
    public class ReportPrintDocumentTests
    {
        /// <summary>
        /// A report longer than a page, with lines wider than it, prints every row and every column
        /// on the CUPS printer PDF.
        /// </summary>
        [Fact]
        public void RelatorioMaiorQueAPaginaImprimeTudo()
        {
            var tabela = new DataTable("Itens");
            tabela.Columns.Add("Item");
            tabela.Columns.Add("Descricao");
            tabela.Columns.Add("Total");
            foreach (var i in Enumerable.Range(1, 90))
                tabela.Rows.Add("ITEM" + i, string.Join(" ", Enumerable.Repeat("DESCRICAO", 12)), "TOTAL" + i);
            var relatorio = new LocalReport { ReportPath = "Relatorio.rdlc" };
            relatorio.DataSources.Add(new ReportDataSource("Itens", tabela));

            var texto = ImpressoraPdf.Impresso(() => new ReportPrintDocument(relatorio, "PDF").Print());

            foreach (var i in Enumerable.Range(1, 90))
                Assert.Contains("ITEM" + i + " | " + string.Join(" ", Enumerable.Repeat("DESCRICAO", 12)) + " | TOTAL" + i + " ", texto + " ");
        }
    }
}
