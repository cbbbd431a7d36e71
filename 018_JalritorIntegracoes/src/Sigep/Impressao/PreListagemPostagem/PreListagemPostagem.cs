/*
 * Builds a ReportViewer for a pre-listing. The header model feeds the main report and the object
 * list feeds a subreport, with both definitions read from Rec_PreListagemPostagem. The subreport
 * handler reads the list that GerarImpressao stores, so that call has to happen before the report
 * is processed.
 */
using Microsoft.Reporting.WebForms;
using Jalritor.Integracoes.Sigep.Impressao.PreListagemPostagem.ModelView;
using System.Collections.Generic;
using System.IO;

namespace Jalritor.Integracoes.Sigep.Impressao.PreListagemPostagem
{
    public class PreListagemPostagem
    {
        /// <summary>
        /// Set on each GerarImpressao call and read when a subreport is processed, so every viewer
        /// built by one instance sees the most recent list.
        /// </summary>
        List<MV_PreListagemPostagemObjetos> listObjetos;

        public ReportViewer GerarImpressao(MV_PreListagemPostagem MV_PreListagemPostagem, List<MV_PreListagemPostagemObjetos> listObjetos)
        {
            this.listObjetos = listObjetos;

            List<MV_PreListagemPostagem> lista = new List<MV_PreListagemPostagem>();
            lista.Add(MV_PreListagemPostagem);

            ReportViewer rv = new ReportViewer();
            rv.LocalReport.EnableExternalImages = true;

            Stream rec_PreListagemPostagem = new MemoryStream(Rec_PreListagemPostagem.PreListagemPostagem);
            rv.LocalReport.LoadReportDefinition(rec_PreListagemPostagem);

            Stream rec_PreListagemPostagemObjetos = new MemoryStream(Rec_PreListagemPostagem.PreListagemPostagemObjetos);
            // The same name is matched against ReportPath in LocalReport_SubreportProcessing.
            rv.LocalReport.LoadSubreportDefinition("PreListagemPostagemObjetos", rec_PreListagemPostagemObjetos);

            rv.LocalReport.DataSources.Clear();
            rv.LocalReport.SubreportProcessing += new SubreportProcessingEventHandler(LocalReport_SubreportProcessing);
            rv.LocalReport.DataSources.Add(new ReportDataSource("MV_PreListagemPostagem", lista));
            rv.LocalReport.Refresh();

            return rv;
        }

        private void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            // Every instance of this subreport receives the whole list, not rows filtered per
            // header. Other subreport paths get no data source here.
            if (e.ReportPath == "PreListagemPostagemObjetos")
            {
                e.DataSources.Add(new ReportDataSource("MV_PreListagemPostagemObjetos", this.listObjetos));
            }
        }
    }
}
