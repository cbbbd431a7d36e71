using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using Jalritor.NF_e;
using Jalritor.NF_e.Entidade;
using Jalritor.SAT.Entidades;
using Jalritor.Util.Forms.Impressao;

namespace Jalritor.SAT.ImpressaoCfe
{
    /// <summary>
    /// Prints the CF-e-SAT receipt and its cancellation receipt as the NFC-e printing does: the PDF
    /// model writes a PDF to the temporary folder and opens it; every other model sends the
    /// report to the note's printer, once per copy, with the card slips on the first copy only.
    /// </summary>
    public class Impressao
    {
        public void ImprimirCfe(NFe cfe, List<string> listTextoTEF = null)
        {
            var extrato = new ExtratoCfe(cfe);

            if (cfe.modeloImpressora_NFCE == ModeloImpressora_NFCE.PDF)
            {
                AbrirPDF(extrato.RetornaBytes(), "ExtratoCfe_" + cfe.Ide_NumeroNF);
                return;
            }

            int vias = cfe.NumeroViasNFCe < 1 ? 1 : cfe.NumeroViasNFCe;
            for (int via = 0; via < vias; via++)
            {
                Imprimir(extrato.GerarExtrato(via == 0 ? listTextoTEF : null).LocalReport, cfe.NomeImpressora);

                if (via == 0 && listTextoTEF != null)
                    foreach (string texto in listTextoTEF)
                        Imprimir(extrato.GerarTEF(new List<string> { texto }).LocalReport, cfe.NomeImpressora);
            }
        }

        public void ImprimirCancelamentoCfe(NFe cfe, RetornoCancelamento retornoCancelamento)
        {
            var extrato = new ExtratoCancelamentoCfe(cfe, retornoCancelamento);

            if (cfe.modeloImpressora_NFCE == ModeloImpressora_NFCE.PDF)
            {
                AbrirPDF(extrato.RetornaBytes(), "ExtratoCancelamentoCfe_" + cfe.Ide_NumeroNF);
                return;
            }

            Imprimir(extrato.GerarExtratoCancelamento().LocalReport, cfe.NomeImpressora);
        }

        private static void Imprimir(Microsoft.Reporting.WebForms.LocalReport report, string impressora)
        {
            using (var documento = new ReportPrintDocument(report, impressora))
            {
                documento.Print();
            }
        }

        private static void AbrirPDF(byte[] pdf, string nome)
        {
            string arquivo = Path.Combine(Path.GetTempPath(), nome + ".PDF");
            File.WriteAllBytes(arquivo, pdf);
            Process.Start(arquivo);
        }
    }
}
