/*
 * Renders the GNRE report from a list of print rows, either straight to the page through an
 * UpdatePanel or to a byte array. Both paths build the same report viewer.
 */
using Jalritor.Util;
using Jalritor.Util.Report;
using System.Collections.Generic;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento.Impressao
{
    public class GNRE
    {
        public void Gerar(List<ModelView.MV_ImpressaoGNRE> impressaoGNRE, UpdatePanel upp)
        {
            GerarGuiaGNRE(impressaoGNRE).Gerar(upp);
        }

        public byte[] GerarBytes(List<ModelView.MV_ImpressaoGNRE> impressaoGNRE)
        {
            return GerarGuiaGNRE(impressaoGNRE).GerarBytes();
        }

        /// <summary>
        /// The data source name "MV_ImpressaoGNRE" must match the dataset name used by the GNRE
        /// report definition for the rows to bind, and printing uses the default configuration
        /// mode.
        /// </summary>
        private Relatorios.Impressao.ReportViewer GerarGuiaGNRE(List<ModelView.MV_ImpressaoGNRE> impressaoGNRE)
        {
            Relatorios.Impressao.ReportViewer rv = new Relatorios.Impressao.ReportViewer();
            rv.ReportDefinition = Rec_GuiaRecolhimento.GNRE;
            rv.ReportDataSource.Add(new Relatorios.Impressao.ReportDataSource("MV_ImpressaoGNRE", impressaoGNRE));
            rv.ModoImpressao = ModoImpressao.UtilizarConfiguracaoPadrao;


            return rv;
        }
    }
}
