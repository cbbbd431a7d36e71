/*
 * Builds expedition printouts in two forms: a per-item list for selected orders, and an expedition
 * report that embeds those items as a subreport. Each public Gerar method calls a private Listar
 * method. That method loads the data into instance fields and sets the report definition,
 * subreports, parameters, width and logo company. The report is then either rendered into the
 * UpdatePanel or returned as bytes. The subreport handler reads the same fields while rendering,
 * so the Listar step must fill the lists before Gerar or GerarBytes runs, and a later build on the
 * same instance replaces them.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using System.Web;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao;
using System.Web.UI;
using System.Data.Common;
using System.Data;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Relatorios.Expedicao.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Impressao;

namespace Jalritor.ERP.Dominio.Relatorios.Expedicao
{
    public partial class Expedicao
    {
        /// <summary>
        /// Panel handed to report.Gerar by the on-screen methods; the byte-returning methods never
        /// read it.
        /// </summary>
        UpdatePanel upp;
        /// <summary>
        /// Filter lines for the Filtro subreport; only MontaFiltrosItens sets it, so the expedition
        /// report leaves it untouched.
        /// </summary>
        List<Filtros.Filtro> listFiltro;

        /// <summary>
        /// Expedition rows, bound directly as the main data source of the expedition report.
        /// </summary>
        List<MV_Expedicao> listaMV_Expedicao;
        /// <summary>
        /// Item rows served to the MV_ExpedicaoPedidosItens subreport and also scanned to decide
        /// which columns and header text appear.
        /// </summary>
        List<MV_ExpedicaoPedidosItens> listaMV_ExpedicaoPedidosItens;

        DataBaseEntities db = null;
        /// <summary>
        /// Uses the caller's context when one is given, so these queries share it; otherwise
        /// creates a new one.
        /// </summary>
        public Expedicao(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null) this.db = db;
            else this.db = new DataBaseEntities();

            this.upp = upp;

        }

        #region Expedicao por Item 

        public void GerarRelatorioItens(FiltrosExpedicaoPedidosItens filtros)
        {
            var report = ListarRelatorioItens(filtros);
            report.Gerar(this.upp);
        }

        public byte[] GerarBytesRelatorioItens(FiltrosExpedicaoPedidosItens filtros)
        {
            var report = ListarRelatorioItens(filtros);
            return report.GerarBytes();
        }

        /// <summary>
        /// Assembles the per-item report; Analitico and Ordem choose the layout, and the loaded
        /// items drive the column flags, header text and page width.
        /// </summary>
        private ReportViewer ListarRelatorioItens(FiltrosExpedicaoPedidosItens filtros)
        {
            // Stops with a business-rule exception before any query when no order is selected.
            if (filtros.CodPedidos.Count == 0)
            {
                throw new RegraDeNegocioException("Nenhum pedido selecionado! Verifique.");
            }

            // Must run before the flags below, which are all computed from this list.
            this.listaMV_ExpedicaoPedidosItens = GerarDadosExpedicoesPedidosItens(filtros);


            // Fills listFiltro, which the Filtro subreport reads during rendering.
            this.MontaFiltrosItens(filtros);

            ReportViewer report = new ReportViewer();
            report.ReportDefinition = Rec_Expedicao.RL_PedidosExpedicaoItens;

            report.SubreportDefinition.Add(new SubreportDefinition("Filtro", Filtros.Rec_Filtro.Filtro));

            // Only the combination of non-analytic and Ordem 3 uses the synthetic layout; every
            // other case, such as analytic with Ordem 3, gets the analytic one. Both are
            // registered under the same name, so the handler serves them the same list.
            if (!filtros.Analitico && filtros.Ordem == 3) 
                report.SubreportDefinition.Add(new SubreportDefinition("MV_ExpedicaoPedidosItens", Rec_Expedicao.ExpedicaoPedidosItensSintetico));
            else 
                report.SubreportDefinition.Add(new SubreportDefinition("MV_ExpedicaoPedidosItens", Rec_Expedicao.ExpedicaoPedidosItensAnalitico));

            report.SubreportProcessing = new Microsoft.Reporting.WebForms.SubreportProcessingEventHandler(this.LocalReport_SubreportProcessing);

            report.ReportParameter.Add("Analitico", filtros.Analitico.ToString());
            report.ReportParameter.Add("Ordem", filtros.Ordem.ToString());
            // The returnable-quantity column is shown only if at least one item has a returnable
            // package.
            report.ReportParameter.Add("MostrarQuantidadeRetornavel", (listaMV_ExpedicaoPedidosItens.Where(x =>x.EmbalagemRetornavel).Count() > 0).ToString());
            report.ReportParameter.Add("MostrarCubagem", this.db.ConfGeral.ImprimirCubagemProduto.GetValueOrDefault().ToString());
            // LocalEstoque and QuantidadeEmbalagem count as present unless exactly empty, so a
            // null value also turns the column on.
            report.ReportParameter.Add("MostrarLocal", (listaMV_ExpedicaoPedidosItens.Where(x => x.LocalEstoque != string.Empty).Count() > 0).ToString());
            report.ReportParameter.Add("MostrarQuantidadeEmbalagem", (listaMV_ExpedicaoPedidosItens.Where(x => x.QuantidadeEmbalagem != string.Empty).Count() > 0).ToString());
            report.ReportParameter.Add("MostrarTransportador", this.db.ConfGeral.ImprimirTransportadorPedidoExpedicao.GetValueOrDefault().ToString());

            string mensagemTopo = string.Empty;
            if (!string.IsNullOrEmpty(filtros.Rota))
                mensagemTopo += "Rota: " + filtros.Rota;

            // Distinct non-empty separation lots joined with commas. With Rota "R1" and lots A and
            // B, the header becomes two lines: "Rota: R1", then "Lote de Separação: A, B".
            var lotes = string.Join(", ", listaMV_ExpedicaoPedidosItens.Where(x => x.LoteSeparacao != "").Select(x => x.LoteSeparacao).Distinct().ToList());

            if (!string.IsNullOrEmpty(lotes))
            {
                // The line break is added only when a route line already exists, so a header with
                // only lots has no leading blank line.
                if (!string.IsNullOrEmpty(mensagemTopo)) mensagemTopo += Environment.NewLine;

                mensagemTopo += "Lote de Separação: " + lotes;
            }

            report.ReportParameter.Add("MensagemTopo", mensagemTopo);

            // The base width of 21.9 grows by 1.5 for the balance column outside the Expedicao
            // origin and by 1.6 for cubage; with both on, the width is 25.0.
            decimal widthReport = new decimal(21.9);

            if (filtros.ConsultaOrigem == ConsultaOrigem.Expedicao)
            {
                report.ReportParameter.Add("MostrarSaldo", "0");
            }
            else
            {
                widthReport += new decimal(1.5);

                report.ReportParameter.Add("MostrarSaldo", "1");
            }



            if (this.db.ConfGeral.ImprimirCubagemProduto.GetValueOrDefault())
            {
                widthReport += new decimal(1.6);
            }

            report.Width = widthReport;
            report.ModoImpressao = filtros.ModoImpressao;


            int codEmpresas = 1;
            // The logo company falls back to 1 for an empty result; otherwise it is the first
            // item's company, even when the items span several companies.
            if (listaMV_ExpedicaoPedidosItens.Count() > 0) codEmpresas = listaMV_ExpedicaoPedidosItens.FirstOrDefault().CodEmpresas;
            report.CodEmpresaLogo = codEmpresas;


            return report;
        }

        /// <summary>
        /// Builds the readable list of applied filters for the Filtro subreport. Each entry is
        /// added only when its filter is set, in the order it will print.
        /// </summary>
        private void MontaFiltrosItens(FiltrosExpedicaoPedidosItens filtros)
        {
            List<Filtros.Filtro> listaFiltro = new List<Filtros.Filtro>();

            if (!string.IsNullOrWhiteSpace(filtros.NumerosPedidos)) listaFiltro.Add(new Relatorios.Filtros.Filtro("Pedido(s):", string.Join(",", filtros.NumerosPedidos)));
            if (!string.IsNullOrWhiteSpace(filtros.NumeroOrigem)) listaFiltro.Add(new Relatorios.Filtros.Filtro("Número de Origem:", filtros.NumeroOrigem));

            if (filtros.DataInicio.HasValue || filtros.DataFim.HasValue) listaFiltro.Add(new Filtros.Filtro(filtros.TipoPeriodo, filtros.DataInicio, filtros.DataFim));
            if (!string.IsNullOrWhiteSpace(filtros.Clientes)) listaFiltro.Add(new Filtros.Filtro("Cliente(s):", string.Join(",", filtros.Clientes)));
            if (!string.IsNullOrWhiteSpace(filtros.ClientesInscricoes)) listaFiltro.Add(new Filtros.Filtro("Inscrições:", filtros.ClientesInscricoes));
            if (!string.IsNullOrWhiteSpace(filtros.Canal)) listaFiltro.Add(new Filtros.Filtro("Canal:", filtros.Canal));

            if (!string.IsNullOrWhiteSpace(filtros.Vendedores))
                listaFiltro.Add(new Filtros.Filtro("Vendedor(es):", filtros.Vendedores));
            else
            {
                // With no seller chosen, the line comes from the user's employee permission and is
                // added only when that permission is limited to enabled employees.
                Permissao permissao = new Permissao(this.db);

                MV_PermissaoUsuarioFuncionarios mv_Permissao = permissao.PermissaoFuncionarios(false);

                if (mv_Permissao.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                {
                    listaFiltro.Add(new Filtros.Filtro("Vendedor(es):", string.Join(",", mv_Permissao.DescricaoFuncionarios)));
                }
            }

            if (!string.IsNullOrWhiteSpace(filtros.VendedoresAuxiliares)) listaFiltro.Add(new Filtros.Filtro("Vendedor(es) Auxiliar(es):", filtros.VendedoresAuxiliares));
            if (!string.IsNullOrWhiteSpace(filtros.Status)) listaFiltro.Add(new Filtros.Filtro("Status:", string.Join(",", filtros.Status)));
            if (filtros.CodExpedicao.Count > 0) listaFiltro.Add(new Relatorios.Filtros.Filtro("Código Expedição:", string.Join(",", filtros.CodExpedicao)));
            if (!string.IsNullOrWhiteSpace(filtros.Estado)) listaFiltro.Add(new Filtros.Filtro("Estado:", filtros.Estado));
            if (!string.IsNullOrWhiteSpace(filtros.Cidades)) listaFiltro.Add(new Filtros.Filtro("Cidade(s):", string.Join(",", filtros.Cidades)));

            if (filtros.Rotas.Count > 0) listaFiltro.Add(new Filtros.Filtro("Rota(s):", string.Join(",", filtros.Rotas)));
            
            if (!string.IsNullOrWhiteSpace(filtros.CodProdutos)) listaFiltro.Add(new Relatorios.Filtros.Filtro("Produto(s):", string.Join(",", filtros.CodProdutos)));
            if (!string.IsNullOrWhiteSpace(filtros.Grupos)) listaFiltro.Add(new Filtros.Filtro("Grupo(s):", string.Join(",", filtros.Grupos)));
            if (!string.IsNullOrWhiteSpace(filtros.NaturezasOperacao)) listaFiltro.Add(new Filtros.Filtro("Natureza de Operação:", string.Join(",", filtros.NaturezasOperacao)));
            if (!string.IsNullOrWhiteSpace(filtros.Transportador)) listaFiltro.Add(new Filtros.Filtro("Transportador:", filtros.Transportador));

            // Replaces any earlier list rather than appending to it.
            this.listFiltro = listaFiltro;
        }
        #endregion

        #region Expedição

        public void GerarRelatorioExpedicao(FiltrosExpedicao filtros)
        {
            var report = ListarRelatorioExpedicao(filtros);
            report.Gerar(this.upp);
        }

        public byte[] GerarBytesRelatorioExpedicao(FiltrosExpedicao filtros)
        {
            var report = ListarRelatorioExpedicao(filtros);
            return report.GerarBytes();
        }

        /// <summary>
        /// Loads expeditions first, then their items through the same loader as the item report,
        /// with fixed settings: Ordem 1, non-analytic, Expedicao origin. This path skips
        /// ListarRelatorioItens, so the empty-order check there does not apply.
        /// </summary>
        private ReportViewer ListarRelatorioExpedicao(FiltrosExpedicao filtros)
        {
            this.listaMV_Expedicao = new ConsultarExpedicao(db).CarregarDadosExpedicoes(filtros).ToList();
            this.listaMV_ExpedicaoPedidosItens = GerarDadosExpedicoesPedidosItens(new FiltrosExpedicaoPedidosItens
            {
                Ordem = 1,
                Analitico = false,
                ConsultaOrigem = ConsultaOrigem.Expedicao,
                ModoImpressao = filtros.ModoImpressao,
                CodExpedicao = this.listaMV_Expedicao.Select(x => x.Cod).Distinct().ToList(),
                CodPedidos = this.listaMV_Expedicao.SelectMany(x => x.CodPedidos).Distinct().ToList()
            });

            ReportViewer report = new ReportViewer();
            report.ReportDefinition = Rec_Expedicao.RL_Expedicao;
            report.ReportDataSource.Add(new ReportDataSource("MV_Expedicao", listaMV_Expedicao));

            // Always uses the analytic item layout, and no Filtro subreport is registered, so
            // listFiltro is not needed.
            report.SubreportDefinition.Add(new SubreportDefinition("MV_ExpedicaoPedidosItens", Rec_Expedicao.ExpedicaoPedidosItensAnalitico));

          
            report.SubreportProcessing = new Microsoft.Reporting.WebForms.SubreportProcessingEventHandler(this.LocalReport_SubreportProcessing);

            report.ReportParameter.Add("Analitico", false.ToString());
            report.ReportParameter.Add("Rota", "");
            report.ReportParameter.Add("Ordem", "1");
            report.ReportParameter.Add("MostrarQuantidadeRetornavel", (listaMV_ExpedicaoPedidosItens.Where(x => x.EmbalagemRetornavel).Count() > 0).ToString());
            report.ReportParameter.Add("MostrarCubagem", this.db.ConfGeral.ImprimirCubagemProduto.GetValueOrDefault().ToString());

            // Wider base than the item report; cubage adds 2.5, giving 34.5.
            decimal widthReport = new decimal(32);
            
            // The balance column stays hidden because the origin here is always Expedicao.
            report.ReportParameter.Add("MostrarSaldo", "0");

            if (this.db.ConfGeral.ImprimirCubagemProduto.GetValueOrDefault())
            {
                widthReport += new decimal(2.5);
            }

            report.Width = widthReport;
            report.ModoImpressao = filtros.ModoImpressao;

            int codEmpresas = 1;
            // The logo company comes from the items, not the expedition rows, and defaults to 1
            // when there are none.
            if (listaMV_ExpedicaoPedidosItens.Count() > 0) codEmpresas = listaMV_ExpedicaoPedidosItens.FirstOrDefault().CodEmpresas;
            report.CodEmpresaLogo = codEmpresas;

            return report;
        }
        #endregion

        /// <summary>
        /// Supplies data for each subreport as the viewer requests it, matching ReportPath against
        /// the names registered in the Listar methods; any other name gets no data source.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, Microsoft.Reporting.WebForms.SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "Filtro")
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", this.listFiltro));
            }

            if (e.ReportPath == "MV_ExpedicaoPedidosItens")
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_ExpedicaoPedidosItens", this.listaMV_ExpedicaoPedidosItens));
            }
        }

    }

}
