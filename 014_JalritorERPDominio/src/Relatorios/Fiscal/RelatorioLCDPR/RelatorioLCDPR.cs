/*
 * Builds the LCDPR report. It loads the book through LivroCaixaDigitalProdutorRural.CarregarDados,
 * reads the contributor client from the database, and sets up a ReportViewer with a main
 * definition, four data subreports and a filter subreport. LocalReport_SubreportProcessing
 * supplies subreport data only when rendering asks for it, and it reads the fields that
 * GerarRelatorio sets. The viewer must therefore be rendered after GerarRelatorio on the same
 * instance. Gerar renders into the UpdatePanel, and GerarBytes returns the rendered bytes.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.LivroCaixaDigitalProdutorRural;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using static Evvavex.Util.ConversorHelper;
using static Evvavex.Util.FormatHelper;
using Microsoft.Reporting.WebForms;
using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Entidades = Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.LivroCaixaDigitalProdutorRural.Entidades;
using ReportViewer = Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer;
using SubreportDefinition = Jalritor.ERP.Dominio.Relatorios.Impressao.SubreportDefinition;
using ReportDataSource = Microsoft.Reporting.WebForms.ReportDataSource;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioLCDPR
{
    public class RelatorioLCDPR
    {
        private UpdatePanel upp;
        private FiltrosLivroCaixaDigitalProdutorRural filtros;
        private List<Filtro> listFiltro;
        private Entidades.LCDPR livroCaixa;

        /// <summary>
        /// Entity context used for the client lookup and handed to the book loader; it is either
        /// supplied by the caller or created in the constructor.
        /// </summary>
        private DataBaseEntities db = null;

        /// <summary>
        /// When a context is passed in, the report shares it; otherwise it uses a new one of its
        /// own. The UpdatePanel is used only by Gerar.
        /// </summary>
        public RelatorioLCDPR(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();

            this.upp = upp;
        }

        public void Gerar(FiltrosLivroCaixaDigitalProdutorRural filtros)
        {
            GerarRelatorio(filtros).Gerar(upp);
        }

        public byte[] GerarBytes(FiltrosLivroCaixaDigitalProdutorRural filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }

        /// <summary>
        /// Sets filtros and livroCaixa first because MontaFiltros and the subreport handler read
        /// these fields rather than parameters. Reordering would leave those fields null or still
        /// holding data from an earlier call.
        /// </summary>
        private ReportViewer GerarRelatorio(FiltrosLivroCaixaDigitalProdutorRural filtros)
        {
            this.filtros = filtros;
            this.livroCaixa = new LivroCaixaDigitalProdutorRural(this.db).CarregarDados(filtros);
            MontaFiltros();

            ReportViewer rv = new ReportViewer();
            rv.ReportDefinition = Rec_RelatorioLCDPR.RelatorioLCDPR;

            // FirstOrDefault gives null when no client matches CodClientes, and both parameters
            // below then fall back to empty strings.
            var Cliente = db.TAB_Clientes.Where(x => x.Cod == this.filtros.CodClientes)
                                                  .Select(x => new { Nome = x.Descricao, x.CPF, x.CNPJ, x.TipoPessoa })
                                                  .FirstOrDefault();

            rv.ReportParameter.Add("Contribuinte", Cliente?.Nome ?? string.Empty);
            // A TipoPessoa of true selects CNPJ; false or null selects CPF, and CPF_CNPJ then
            // formats the chosen value.
            rv.ReportParameter.Add("DocumentoContribuinte", Cliente == null ? string.Empty : CPF_CNPJ(Cliente.TipoPessoa.GetValueOrDefault() ?
                                                                                    Cliente.CNPJ : Cliente.CPF));
            // Each name registered here is the ReportPath the handler matches on, so renaming one
            // without the other leaves that subreport without data.
            rv.SubreportDefinition.Add(new SubreportDefinition("Filtro", Relatorios.Filtros.Rec_Filtro.Filtro));
            rv.SubreportDefinition.Add(new SubreportDefinition("MV_Propriedades", Rec_RelatorioLCDPR.Propriedades));
            rv.SubreportDefinition.Add(new SubreportDefinition("MV_PropriedadesParticipantes", Rec_RelatorioLCDPR.PropriedadesParticipantes));
            rv.SubreportDefinition.Add(new SubreportDefinition("MV_MovimentacaoFinanceira", Rec_RelatorioLCDPR.MovimentacaoFinanceira));
            rv.SubreportDefinition.Add(new SubreportDefinition("MV_ResumoMensal", Rec_RelatorioLCDPR.ResumoMensal));

            rv.SubreportProcessing = LocalReport_SubreportProcessing;

            rv.Width = 33.4M;
            rv.OrientacaoImpressao = OrientacaoImpressao.Paisagem;
            rv.ModoImpressao = filtros.ModoImpressao;
            
            // The logo company defaults to 1. When codes are selected, for example CodEmpresas =
            // [7, 3], the first one, 7, supplies the logo.
            var empresa = 1;
            if (filtros.CodEmpresas.Count() > 0)
                empresa = filtros.CodEmpresas.First();
            rv.CodEmpresaLogo = empresa;
            return rv;
        }

        /// <summary>
        /// Runs for each subreport instance while the report renders. It dispatches on ReportPath,
        /// attaches the matching list from livroCaixa or listFiltro, and ignores unknown paths.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "Filtro")
            {
                e.DataSources.Add(new ReportDataSource("Filtro", listFiltro));
            }
            else if (e.ReportPath == "MV_ResumoMensal")
            {
                e.DataSources.Add(new ReportDataSource("ResumoMensalDemonstrativoResultadoAtividadeRural", livroCaixa.listaResumoMensalDemonstrativoResultadoAtividadeRural));
            }
            else if (e.ReportPath == "MV_MovimentacaoFinanceira")
            {
                e.DataSources.Add(new ReportDataSource("DemonstrativoResultadoAtividadeRural", livroCaixa.listaDemonstrativoResultadoAtividadeRural));
            }
            else if (e.ReportPath == "MV_Propriedades")
            {
                e.DataSources.Add(new ReportDataSource("CadastroImoveisRurais", livroCaixa.listaCadastroImoveisRurais));
            }
            else if (e.ReportPath == "MV_PropriedadesParticipantes")
            {
                // The parent report passes each property's CodigoImovel as a parameter. The
                // handler finds that property and supplies its third-party records, or an empty
                // list when CadastrosTerceiros is null.
                int codigoImovel = Evvavex.Util.ConversorHelper.Int(e.Parameters["CodigoImovel"].Values[0]);
                e.DataSources.Add(new ReportDataSource("CadastroTerceiros", this.livroCaixa.listaCadastroImoveisRurais.FirstOrDefault(x => x.CodigoImovel == codigoImovel).CadastrosTerceiros ?? new List<Entidades.CadastroTerceiros>()));
            }
        }

        /// <summary>
        /// Rebuilds the list shown in the Filtro subreport. Companies and the contributor are added
        /// only when selected, and the period is always added.
        /// </summary>
        private void MontaFiltros()
        {
            listFiltro = new List<Relatorios.Filtros.Filtro>();
            if (filtros.CodEmpresas.Count > 0)
                listFiltro.Add(new Relatorios.Filtros.Filtro("Empresa(s): ", string.Join(", ", filtros.Empresas)));

            if (filtros.CodClientes > 0)
                listFiltro.Add(new Relatorios.Filtros.Filtro("Contribuinte: ", filtros.NomeClientes));

            listFiltro.Add(new Relatorios.Filtros.Filtro("Período: ", filtros.DataInicial, filtros.DataFinal));

            if (filtros.CodEmpresas.Count > 0)
                listFiltro.Add(new Relatorios.Filtros.Filtro("Bancos: ", string.Join(", ", filtros.Bancos)));
        }
    }
}
