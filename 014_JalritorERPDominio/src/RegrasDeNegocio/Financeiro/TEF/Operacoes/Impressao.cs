/*
 * Prints TEF receipt texts. ImprimirComprovante renders the list into a ReportViewer through
 * DanfeNFCe.GerarTEF and first tries the configured receipt printer through
 * GerenciadorComunicacaoWeb.Imprimir. It falls back to GerarReport direct printing on the page
 * when no printer name is set or when Imprimir returns a non-empty text. Any exception is rethrown
 * as RegraDeNegocioException with the original as inner exception.
 */
using System;
using System.Collections.Generic;
using System.Web.UI;
using Microsoft.Reporting.WebForms;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades;
using Jalritor.ERP.Dominio.SignalR;
using ReportViewer = Microsoft.Reporting.WebForms.ReportViewer;
using Jalritor.NF_e;
using Jalritor.Util;
using Jalritor.Util.Report;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Operacoes
{
    public partial class Impressao
    {
        #region Propriedade
        private readonly TransacaoTEFParametrosControle _parametros;
        #endregion

        public void ImprimirComprovante(List<string> ListComprovanteTEF, UpdatePanel Upp)
        {
            try
            {
                // An empty list prints nothing, and a null list fails inside the try and is
                // wrapped like any other error.
                if (ListComprovanteTEF.Count > 0)
                {
                    DanfeNFCe danfeComprovanteTEF = new DanfeNFCe(null);

                    ReportViewer ReportView = danfeComprovanteTEF.GerarTEF(ListComprovanteTEF);

                    // Because of ?. a null parameter object counts as no printer, and ||
                    // short-circuits, so Imprimir is not called when no name is set.
                    if (string.IsNullOrWhiteSpace(_parametros?.NomeImpressoraCupom) ||
                        !string.IsNullOrWhiteSpace(new GerenciadorComunicacaoWeb(null).Imprimir(_parametros, ReportView)))
                    {
                        new GerarReport(Upp).Gerar(ReportView, ModoImpressao.Direta);
                    }
                }
            }
            catch (Exception e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
