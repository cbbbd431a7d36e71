/*
 * Groups what one remittance file needs: the titles, the emitter and bank data, the sequence
 * numbers used in names and header, and the layout and file type.
 */
using Jalritor.Boleto.Pagamento.UtilPagamento;
using System.Collections.Generic;

namespace Jalritor.Boleto.Pagamento.Entidades
{
    public class MV_RemessaPagamento
    {
        /// <summary>
        /// Starts with an empty title list and a blank emitter, so both can be filled in without
        /// being assigned first.
        /// </summary>
        public MV_RemessaPagamento()
        {
            Titulos = new List<MV_Titulo>();
            EmitenteBanco = new MV_EmitenteBanco();
        }

        public List<MV_Titulo> Titulos { get; set; }
        public MV_EmitenteBanco EmitenteBanco { get; set; }
        public int SequenciaArquivo { get; set; }
        public int SequencialPagamentoFinnet { get; set; }
        public Layout Layout { get; set; }
        public TipoArquivo TipoArquivo { get; set; }
    }
}
