/*
 * Row model for a recipe in the state integration listings, linking it to a company, technical
 * responsible, customer and invoice, with integration flags, dates and an error reason.
 * StatusIntegracao maps the flags to a Font Awesome icon span with a hover popover.
 */
using Evvavex.Util;
using static Evvavex.Util.FormatHelper;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.IntegracoesEstaduais.Entidades
{
    public class MV_Receitas
    {
        public int Cod { get; set; }

        public int CodEmpresas { get; set; }

        public int CodResponsavelTecnico { get; set; }

        public string Numero { get; set; }

        public DateTime DataEmissao { get; set; }

        public int CodClientes { get; set; }

        public string Cliente { get; set; }

        public string Situacao { get; set; }

        public string NumeroNota { get; set; }

        public int CodNotas { get; set; }

        public bool Integrado { get; set; }

        public bool IntegradoCancelamento { get; set; }

        public DateTime DataIntegracao { get; set; }

        public DateTime DataIntegracaoCancelamento { get; set; }

        public string Motivo { get; set; }

        public string StatusIntegracao
        {
            get
            {
                // The grey "Not integrated" icon covers two cases: not integrated with no reason,
                // or integrated with situation "C" whose cancellation is not yet integrated,
                // whatever Motivo holds. For example, Integrado true, IntegradoCancelamento false
                // and Situacao "C" land here. Otherwise, only a recipe that is not integrated and
                // has a reason reaches the warning, which HTML-encodes Motivo.
                if (!this.Integrado && string.IsNullOrEmpty(this.Motivo) || (this.Integrado && !this.IntegradoCancelamento && this.Situacao == "C"))
                    return "<span class='far fa-check-circle font-18' data-toggle=\"popover\" data-placement=\"left\" data-trigger=\"hover\" data-content=\"Não Integrado\"</span>";
                else if (this.Integrado && !this.IntegradoCancelamento)
                {
                    // Integrated, cancellation not integrated, situation other than "C": a green
                    // icon with the integration date formatted by FormatHelper.DataHora.
                    var msg = "Data de Integração: " + FormatHelper.DataHora(DataIntegracao);
                    return "<span class='far fa-check-circle text-success font-18' data-toggle=\"popover\" data-placement=\"left\" data-trigger=\"hover\" data-content=\"" + msg + "\"\"</span>";
                }
                else if (this.Integrado && this.IntegradoCancelamento)
                {
                    // Both flags set: a green icon listing both dates, separated by a newline and
                    // a carriage return inside the popover text.
                    var msg = "Data de Integração: " + Evvavex.Util.FormatHelper.DataHora(DataIntegracao) + "\n\rData de Integração Cancelamento " + Evvavex.Util.FormatHelper.DataHora(DataIntegracaoCancelamento);
                    return "<span class='far fa-check-circle text-success font-18' data-toggle=\"popover\" data-placement=\"left\" data-trigger=\"hover\" data-content=\"" + msg + "\"\"</span>";
                }
                else
                    return "<span class='fa-regular fa-triangle-exclamation text-warning font-18' data-toggle=\"popover\" data-placement=\"left\" data-trigger=\"hover\" title=\"Erro ao Integrar\" data-content=\"" + System.Net.WebUtility.HtmlEncode(this.Motivo) + "\"\"</span>";
            }
        }
    }
}
