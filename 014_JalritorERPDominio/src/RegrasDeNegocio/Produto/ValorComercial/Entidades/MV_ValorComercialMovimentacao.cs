/*
 * One row of a product's commercial value history, prepared for display. Computed properties
 * format the note link, the note number and the quantity.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.ValorComercial.Entidades
{
    public class MV_ValorComercialMovimentacao
    {
        private string _documento;
        public int Sequencia { get; set; }
        public DateTime Data { get; set; }
        /// <summary>
        /// CodNotas 15 gives "~/CL_NotasDetalhe.aspx?Cod=15"; zero or a negative number gives an
        /// empty string.
        /// </summary>
        public string LinkDocumento { get => this.CodNotas > 0 ? string.Format("~/CL_NotasDetalhe.aspx?Cod={0}", CodNotas) : ""; }
        public string Documento {
            get
            {
                // A blank number shows as empty, and "123" shows as "NF: 123".
                if (string.IsNullOrWhiteSpace(_documento))
                    return string.Empty;
                else
                    return "NF: " + _documento;
            }
            set
            {
                _documento = value;
            }
        }
        public int CodNotas { get; set; }
        public string NaturezaOperacao { get; set; }
        public string Cliente { get; set; }
        public decimal Quantidade { get; set; }
        /// <summary>
        /// Zero or negative quantities show blank instead of a formatted number.
        /// </summary>
        public string QuantidadeGrid { get => this.Quantidade > 0 ? Evvavex.Util.FormatHelper.Valor(this.Quantidade, 2, 4) : ""; }
        /// <summary>
        /// Returns "A" only when MotivoAcerto holds text.
        /// </summary>
        public string Situacao { get => string.IsNullOrWhiteSpace(this.MotivoAcerto) ? "" : "A"; }
        public string MotivoAcerto { get; set; }
        public decimal ValorComercial { get; set; }
        public decimal ValorMedioComercial { get; set; }

    }
}
