using System.Collections.Generic;
using System.Text;
using System.Xml;
using Xunit;

namespace Jalritor.Util.Report.Tests
{
    public class ReportTests
    {
        private static readonly byte[] Definicao = Encoding.UTF8.GetBytes("<Report><DataSets><DataSet Name=\"dsProdutos\"/></DataSets></Report>");

        private class Produto
        {
            public int Cod { get; set; }
            public string Descricao { get; set; }
        }

        [Fact]
        public void GerarBytes_HandsTheDataSourcesAndParametersOnToTheRenderer()
        {
            var relatorio = new ReportViewer
            {
                ReportDefinition = Definicao,
                ModoImpressao = ModoImpressao.PDF,
            };
            relatorio.ReportDataSource.Add(new ReportDataSource("dsProdutos", new List<object> { new Produto { Cod = 1, Descricao = "Parafuso" } }));
            relatorio.ReportParameter.Add("Empresa", "Loja Centro");

            string pdf = Encoding.GetEncoding("ISO-8859-1").GetString(relatorio.GerarBytes());

            Assert.StartsWith("%PDF", pdf);
            Assert.Equal("pdf", relatorio.extension);
            Assert.Contains("(dsProdutos)", pdf);
            Assert.Contains("(1 | Parafuso)", pdf);
            Assert.Contains("(Empresa: Loja Centro)", pdf);
        }

        [Fact]
        public void GerarBytes_LoadsSubreportsAndAsksForTheirData()
        {
            string pedido = null;
            var relatorio = new ReportViewer { ReportDefinition = Definicao, ModoImpressao = ModoImpressao.Web };
            relatorio.SubreportDefinition.Add(new SubreportDefinition("subItens", Definicao));
            relatorio.SubreportProcessing = (sender, e) =>
            {
                pedido = e.ReportPath;
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("dsItens", new List<Produto> { new Produto { Cod = 9, Descricao = "Porca" } }));
            };

            string pdf = Encoding.GetEncoding("ISO-8859-1").GetString(relatorio.GerarBytes());

            Assert.Equal("subItens", pedido);
            Assert.Contains("(9 | Porca)", pdf);
        }

        [Fact]
        public void GerarMemoryStreamReport_BreaksThePageAtQuebraPagina()
        {
            var pdf = Encoding.GetEncoding("ISO-8859-1").GetString(
                new GerarReport().GerarMemoryStreamReport("<p>Primeira</p><quebrapagina></quebrapagina><p>Segunda</p>").ToArray());

            Assert.StartsWith("%PDF", pdf);
            Assert.Contains("/Count 2", pdf);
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
            Assert.Equal(typeof(int), tabela.Columns["Cod"].DataType);
            Assert.Equal(typeof(string), tabela.Columns["Descricao"].DataType);
        }
    }
}
