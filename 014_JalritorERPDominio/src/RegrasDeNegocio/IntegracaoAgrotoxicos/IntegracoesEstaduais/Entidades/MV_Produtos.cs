/*
 * Row model for a product line in the state integration listings: product, batch, unit, crop,
 * quantities and packaging conversion data, the recipe number and the technical responsible, plus
 * integration flags, dates and an error reason. StatusIntegracao maps the flags to a Font Awesome
 * icon span with a hover popover.
 */
using Evvavex.Util;
using static Evvavex.Util.FormatHelper;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.IntegracoesEstaduais.Entidades
{
    public class MV_Produtos
    {
        public int CodProdutos { get; set; }

        public string Produto { get; set; }

        public string Lote { get; set; }

        public string UnidadeMedida { get; set; }

        public string Cultura { get; set; }

        public decimal Quantidade { get; set; }

        public decimal QuantidadeEmbalagem { get; set; }

        public string NumeroReceita { get; set; }

        public string ResponsavelTecnico { get; set; }

        public byte NaoConverterQuantidadeEmbalagem { get; set; }

        public decimal ConversorUnidadeVolumeEmbalagem { get; set; }

        public decimal VolumeEmbalagem { get; set; }

        public bool Integrado { get; set; }

        public bool IntegradoCancelamento { get; set; }

        public DateTime DataIntegracao { get; set; }

        public DateTime DataIntegracaoCancelamento { get; set; }

        public string Motivo { get; set; }
        /// <summary>
        /// Tested in order. Not integrated with no reason gives the grey "Não Integrado" icon.
        /// Integrated gives a green icon with one date, or with two when the cancellation is also
        /// integrated, regardless of Motivo. So the HTML-encoded warning appears only for a product
        /// that is not integrated and has a reason.
        /// </summary>
        public string StatusIntegracao
        {
            get
            {
                if (!this.Integrado && string.IsNullOrEmpty(this.Motivo))
                    return "<span class='far fa-check-circle font-18' data-toggle=\"popover\" data-placement=\"left\" data-trigger=\"hover\" data-content=\"Não Integrado\"</span>";
                else if (this.Integrado && !this.IntegradoCancelamento)
                {
                    // Dates use the custom format "dd/MM/yyyy HH:mm:ss" directly, unlike the other
                    // row models, which call FormatHelper.DataHora. This gives a two-digit day and
                    // month and a 24-hour clock, with the current culture's date and time
                    // separators.
                    var msg = "Data de Integração: " + DataIntegracao.ToString("dd/MM/yyyy HH:mm:ss");
                    return "<span class='far fa-check-circle text-success font-18' data-toggle=\"popover\" data-placement=\"left\" data-trigger=\"hover\" data-content=\"" + msg + "\"\"</span>";
                }
                else if (this.Integrado && this.IntegradoCancelamento)
                {
                    var msg = "Data de Integração: " + this.DataIntegracao.ToString("dd/MM/yyyy HH:mm:ss") + "\n\rData de Integração Cancelamento " + this.DataIntegracaoCancelamento.ToString("dd/MM/yyyy HH:mm:ss");
                    return "<span class='far fa-check-circle text-success font-18' data-toggle=\"popover\" data-placement=\"left\" data-trigger=\"hover\" data-content=\"" + msg + "\"\"</span>";
                }

                else
                    return "<span class='fa-regular fa-triangle-exclamation text-warning font-18' data-toggle=\"popover\" data-placement=\"left\" data-trigger=\"hover\" title=\"Erro ao Integrar\" data-content=\"" + System.Net.WebUtility.HtmlEncode(this.Motivo) + "\"\"</span>";
            }
        }
    }
}
