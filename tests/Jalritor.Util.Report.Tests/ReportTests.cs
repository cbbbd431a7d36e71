/*
 * Checks the report layer in three parts. ReportViewer hands its data sources and subreports to
 * the underlying report and renders Web mode as PDF. GerarReport turns HTML into a PDF, honouring
 * page breaks and image sizes. DatasetHelper builds typed tables from a report definition's
 * DataSets and copies query rows into them.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Xml;
using Xunit;

namespace Jalritor.Util.Report.Tests
{
    public class ReportTests
    {
        /// <summary>
        /// A single DataSet named dsProdutos, the name the data sources below are registered under.
        /// </summary>
        private static readonly byte[] Definicao = Encoding.UTF8.GetBytes("<Report><DataSets><DataSet Name=\"dsProdutos\"/></DataSets></Report>");

        private class Produto
        {
            public int Cod { get; set; }
            public string Descricao { get; set; }
        }

        [Fact]
        public void GerarBytes_HandsTheDataSourcesOnToTheReport_AndRendersTheWebModeAsPdf()
        {
            var produtos = new List<object> { new Produto { Cod = 1, Descricao = "Parafuso" } };
            var relatorio = new ReportViewer
            {
                ReportDefinition = Definicao,
                ModoImpressao = ModoImpressao.Web,
                Logo = "/tmp/logo.png",
            };
            relatorio.ReportDataSource.Add(new ReportDataSource("dsProdutos", produtos));
            relatorio.ReportParameter.Add("Empresa", "Loja Centro");

            relatorio.GerarBytes();

            // Web mode is expected to produce PDF, which shows in extension and mimeType after
            // rendering.
            Assert.Equal("pdf", relatorio.extension);
            Assert.Equal("application/pdf", relatorio.mimeType);
            var fonte = Assert.Single(relatorio.RetornaReportViewer().LocalReport.DataSources);
            Assert.Equal("dsProdutos", fonte.Name);
            // Same rather than Equal: the report holds the caller's list itself, not a copy of it.
            Assert.Same(produtos, fonte.Value);
        }

        [Fact]
        public void GerarBytes_LoadsSubreportsAndAsksForTheirData()
        {
            string pedido = null;
            var relatorio = new ReportViewer { ReportDefinition = Definicao, ModoImpressao = ModoImpressao.Web };
            relatorio.SubreportDefinition.Add(new SubreportDefinition("subItens", Definicao));
            // The handler records which subreport the report asked data for, and that must be the
            // name registered above.
            relatorio.SubreportProcessing = (sender, e) => pedido = e.ReportPath;

            relatorio.GerarBytes();

            Assert.Equal("subItens", pedido);
        }

        [Fact]
        public void GerarMemoryStreamReport_BreaksThePageAtQuebraPagina()
        {
            var pdf = Encoding.GetEncoding("ISO-8859-1").GetString(
                new GerarReport().GerarMemoryStreamReport("<p>Primeira</p><quebrapagina></quebrapagina><p>Segunda</p>").ToArray());

            Assert.StartsWith("%PDF", pdf);
            // /Count 2 in the page tree shows that the quebrapagina element split the text over
            // two pages.
            Assert.Contains("/Count 2", pdf);
        }

        [Fact]
        public void GerarMemoryStreamReport_SizesAnImageToItsStyle()
        {
            string png;
            // A 50 × 10 PNG is drawn at the 100 × 20 size given in its style, twice its own size.
            // That size appears in the page content as the scale part of the image matrix, "100 0
            // 0 20".
            using (var imagem = new System.Drawing.Bitmap(50, 10))
            using (var saida = new System.IO.MemoryStream())
            {
                imagem.Save(saida, System.Drawing.Imaging.ImageFormat.Png);
                png = Convert.ToBase64String(saida.ToArray());
            }

            var pdf = new GerarReport().GerarMemoryStreamReport("<p><img src=\"data:image/png;base64," + png + "\" style=\"height:20px;width:100px\" /></p>").ToArray();

            Assert.Contains("100 0 0 20 ", Encoding.ASCII.GetString(new iTextSharp.text.pdf.PdfReader(pdf).GetPageContent(1)));
        }

        [Fact]
        public void CarregarDataSetRelatorio_BuildsATablePerDataSet()
        {
            var xml = new XmlDocument();
            xml.LoadXml("<Report xmlns:rd=\"urn:rd\"><DataSets><DataSet Name=\"dsProdutos\"><Fields>" +
                        "<Field Name=\"Cod\"><rd:TypeName>System.Int32</rd:TypeName></Field>" +
                        "<Field Name=\"Descricao\"><rd:TypeName>System.String</rd:TypeName></Field>" +
                        "</Fields></DataSet></DataSets></Report>");

            var dataSet = DatasetHelper.CarregarDataSetRelatorio(xml);

            var tabela = dataSet.Tables["dsProdutos"];
            // The rd:TypeName of each Field sets the column type, here Int32 and String.
            Assert.Equal(typeof(int), tabela.Columns["Cod"].DataType);
            Assert.Equal(typeof(string), tabela.Columns["Descricao"].DataType);
        }

        [Fact]
        public void CarregarDadosRelatorio_KeepsANullableFieldWithoutValueEmpty()
        {
            var xml = new XmlDocument();
            xml.LoadXml("<Report xmlns:rd=\"urn:rd\"><DataSets><DataSet Name=\"dsProdutos\"><Fields>" +
                        "<Field Name=\"Cod\"><rd:TypeName>System.Int32</rd:TypeName></Field>" +
                        "<Field Name=\"Preco\"><rd:TypeName>System.Nullable`1[System.Decimal]</rd:TypeName></Field>" +
                        "</Fields></DataSet></DataSets></Report>");
            var consulta = new DataSet();
            var produtos = consulta.Tables.Add("dsProdutos");
            produtos.Columns.Add("Cod", typeof(int));
            produtos.Columns.Add("Preco", typeof(decimal));
            // A DBNull in a decimal column, for a field declared as Nullable Decimal, must stay
            // DBNull after copying instead of becoming 0.
            produtos.Rows.Add(1, DBNull.Value);

            var linha = DatasetHelper.CarregarDadosRelatorio(consulta, DatasetHelper.CarregarDataSetRelatorio(xml)).Tables["dsProdutos"].Rows[0];

            Assert.Equal(1, linha["Cod"]);
            Assert.Equal(DBNull.Value, linha["Preco"]);
        }
    }
}
