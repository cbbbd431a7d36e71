/*
 * Row model for a record in the state integration listings. It holds the record's number, issue
 * date, operation nature, customer and situation, along with integration flags, integration dates
 * and an error reason. StatusIntegracao turns those flags into a Font Awesome icon span with a
 * hover popover for display.
 */
using Evvavex.Util;
using static Evvavex.Util.FormatHelper;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.IntegracoesEstaduais.Entidades
{
    public class MV_Notas
    {
        public int Cod { get; set; }

        public int CodReceita { get; set; }

        public int CodEmpresas { get; set; }

        public string Tipo { get; set; }

        public string Numero { get; set; }

        public DateTime DataEmissao { get; set; }

        public string NaturezaOperacao { get; set; }

        public int CodClientes { get; set; }

        public string Cliente { get; set; }

        public string Situacao { get; set; }

        public bool Integrado { get; set; }

        public bool IntegradoParcialmente { get; set; }

        public bool teste { get; set; }

        public bool IntegradoCancelamento { get; set; }

        public DateTime DataIntegracao { get; set; }

        public DateTime DataIntegracaoCancelamento { get; set; }

        public string Motivo { get; set; }

        /// <summary>
        /// Branches are tested in order and the first match wins. &amp;&amp; binds tighter than ||,
        /// so the second test reads as (not integrated and no reason) or (integrated, cancellation
        /// not integrated, Situacao "C", no reason). The warning branch is reached only when Motivo
        /// is non-empty and the record is not both integrated and cancellation-integrated; only
        /// there is the text HTML-encoded.
        /// </summary>
        public string StatusIntegracao
        {
            get
            {
                // Partial integration gives a grey icon with the integration date, for example
                // Integrado false, IntegradoParcialmente true, Motivo null.
                if (!this.Integrado && this.IntegradoParcialmente && string.IsNullOrEmpty(this.Motivo))
                {
                    var msg = "Integrado Parcialmente: Data Integração: " + FormatHelper.DataHora(DataIntegracao);
                    return "<span class='far fa-check-circle font-18' data-toggle=\"popover\" data-placement=\"left\" data-trigger=\"hover\" data-content=\"" + msg + "\"\"</span>";
                }
                else if (!this.Integrado && string.IsNullOrEmpty(Motivo) || (this.Integrado && !this.IntegradoCancelamento && this.Situacao == "C" && string.IsNullOrEmpty(this.Motivo)))
                    return "<span class='far fa-check-circle font-18' data-toggle=\"popover\" data-placement=\"left\" data-trigger=\"hover\" data-content=\"Não Integrado\"</span>";
                else if (this.Integrado && !this.IntegradoCancelamento && string.IsNullOrEmpty(this.Motivo))
                {
                    // Reached when the record is integrated, the cancellation is not integrated,
                    // the situation is not "C" and there is no reason: a green icon with the
                    // integration date.
                    var msg = "Data de Integração: " + FormatHelper.DataHora(DataIntegracao);
                    return "<span class='far fa-check-circle text-success font-18' data-toggle=\"popover\" data-placement=\"left\" data-trigger=\"hover\" data-content=\"" + msg + "\"\"</span>";
                }
                else if (this.Integrado && this.IntegradoCancelamento)
                {
                    // When both the record and its cancellation are integrated, the popover lists
                    // both dates, whatever Motivo holds.
                    var msg = "Data de Integração: " + Evvavex.Util.FormatHelper.DataHora(DataIntegracao) + "\n\rData de Integração Cancelamento " + Evvavex.Util.FormatHelper.DataHora(DataIntegracaoCancelamento);
                    return "<span class='far fa-check-circle text-success font-18' data-toggle=\"popover\" data-placement=\"left\" data-trigger=\"hover\" data-content=\"" + msg + "\"\"</span>";
                }
                else
                    return "<span class='fa-regular fa-triangle-exclamation text-warning font-18' data-toggle=\"popover\" data-placement=\"left\" data-trigger=\"hover\" title=\"Erro ao Integrar\" data-content=\"" + System.Net.WebUtility.HtmlEncode(this.Motivo) + "\"\"</span>";
            }
        }
    }
}
