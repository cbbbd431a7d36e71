/*
 * Inclusion body for one movement, filled by MontaJsonCadastro and serialized as JSON.
 * MontaJsonCadastro never sets dsObservacao or nrArtTrt.
 */
using System;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Notas.Model
{
    internal class NotaIncluir
    {
        public int nrRegistro { get; set; }
        public string csTipoOperacao { get; set; }
        public string flOperacao { get; set; }
        public string dsSerieNotaFiscal { get; set; }
        /// <summary>
        /// Stays 0, with dsSerieNotaFiscal left null, for outgoing US movements.
        /// </summary>
        public long nrNotaFiscal { get; set; }
        public string nrDocumento { get; set; }
        public DateTime dtOperacao { get; set; }
        public string dsObservacao { get; set; }
        public string nrLote { get; set; }
        public int cdAgrotoxico { get; set; }
        public int cdAgrotoxicoMedida { get; set; }
        public string nrArtTrt { get; set; }
        public string nrReceituario { get; set; }
        /// <summary>
        /// Holds the merged item's summed Quantidade as a whole number.
        /// </summary>
        public int qtMovimentada { get; set; }
        public int cdMunicipio { get; set; }
    }
}
