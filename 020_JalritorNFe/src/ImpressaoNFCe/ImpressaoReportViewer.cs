/*
 * Sends an NFC-e receipt straight to the printer named on the note, then may print extra slips: an
 * installment report and one report per TEF text. One DanfeNFCe instance produces every kind of
 * report, and each is wrapped in a new ReportPrintDocument aimed at nfce.NomeImpressora.
 * numeroVia, via and emContigencia decide whether the extras print, so later vias can skip them.
 */
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Jalritor.NF_e.Entidade;
using Jalritor.Util.Forms.Impressao;

namespace Jalritor.NF_e.ImpressaoNFCe
{
    public class ImpressaoReportViewer
    {
        public void ImprimirNFCe(NFe nfce, bool emContigencia, string via, int numeroVia = 0
        , List<string> listTextoTEF = null)
        {
            var danfeNFCe = new DanfeNFCe(nfce);                 // Danfe

            var reportViewer = danfeNFCe.GerarDanfe(emContigencia, via, false, listTextoTEF);
            var reportPrintDocument = new ReportPrintDocument(reportViewer.LocalReport, nfce.NomeImpressora);
            reportPrintDocument.PrinterSettings.PrinterName = nfce.NomeImpressora;
            reportPrintDocument.Print();
           
            // Installments print only if some payment has FormaPagamento 5. Then, in contingency,
            // only the "Estabelecimento" via prints them; otherwise only numeroVia 0 does. For
            // example, emContigencia false with numeroVia 1 skips them.
            if (nfce.ListaFormasPagamento.Where(x => x.FormaPagamento == 5).ToList().Count > 0)
                if ((emContigencia && via == "Estabelecimento") || (!emContigencia && numeroVia == 0))
                {
                    reportViewer = danfeNFCe.GerarParcelas();                 // Danfe
                    reportPrintDocument = new ReportPrintDocument(reportViewer.LocalReport, nfce.NomeImpressora);
                    reportPrintDocument.PrinterSettings.PrinterName = nfce.NomeImpressora;
                    reportPrintDocument.Print();
                }

            // TEF texts print only when numeroVia is 0, each as its own report.
            if (listTextoTEF != null)
                if (numeroVia == 0)
                    foreach (string item in listTextoTEF)
                    {
                        // Reassigning listTextoTEF inside the loop does not change the iteration,
                        // because foreach already holds the original list's enumerator. Each pass
                        // builds a one-item list, so two TEF texts give two separate prints.
                        listTextoTEF = new List<string>();
                        listTextoTEF.Add(item);
                        reportViewer = danfeNFCe.GerarTEF(listTextoTEF);                 // Danfe
                        reportPrintDocument = new ReportPrintDocument(reportViewer.LocalReport, nfce.NomeImpressora);
                        reportPrintDocument.PrinterSettings.PrinterName = nfce.NomeImpressora;
                        reportPrintDocument.Print();
                    }
        }
    }
}
