/*
 * Builds an NFC-e receipt report through DanfeNFCe and, when asked, saves it as a PDF in the temp
 * folder and opens it. The ReportViewer from GerarDanfe is returned either way, so the caller can
 * still show or print it.
 */
using Microsoft.Reporting.WebForms;
using Jalritor.NF_e.Entidade;
using System.Collections.Generic;
using System;
using System.Diagnostics;
using System.Drawing.Printing;
using System.IO;

namespace Jalritor.NF_e.ImpressaoNFCe
{
    public class ImpressaoPDF
    {
        public ImpressaoPDF()
        {
        }

        public ReportViewer Imprimir(NFe nfce, bool emContigencia, bool abrePDF, List<string> listTextoTEF = null)
        {

            var danfeNFCe = new DanfeNFCe(nfce); // Danfe

            // The via is fixed to "Consumidor" here, and the third argument is true, whereas the
            // printer path passes false.
            var reportViewer = danfeNFCe.GerarDanfe(emContigencia, "Consumidor", true, listTextoTEF);

            if (abrePDF)
            {
                string mimeType = string.Empty;
                string encoding = string.Empty;
                string extension = string.Empty;
                Warning[] warnings = null;
                string[] stream = null;

                // The display name joins the access key with today's date as day/month/year.
                reportViewer.LocalReport.DisplayName = nfce.Ide_ChaveAcessoNFe + "_" + DateTime.Now.ToString("dd/MM/yyyy");
                // Only page height and left margin are set; every other PDF setting keeps the
                // renderer's default.
                string deviceInfo = "<DeviceInfo>";
                deviceInfo += "<PageHeight>29.7cm</PageHeight>";
                deviceInfo += " <MarginLeft>0.2cm</MarginLeft>";
                  deviceInfo += "</DeviceInfo>";

                byte[] bytes = reportViewer.LocalReport.Render("PDF", deviceInfo, out mimeType, out encoding, out extension, out stream, out warnings);
                // The file name depends only on the note number, so rendering the same note again
                // overwrites the earlier file in the temp folder.
                string strFile = "DanfeNFCe_" + nfce.Ide_NumeroNF.ToString() + ".PDF";
                string path = Path.GetTempPath();
                strFile = Path.Combine(path, strFile);
                File.WriteAllBytes(strFile, bytes);
                // Starting the file path opens it with the program the system associates with PDF
                // files.
                Process.Start(strFile);
            }

            return reportViewer;
        }
    }
}
