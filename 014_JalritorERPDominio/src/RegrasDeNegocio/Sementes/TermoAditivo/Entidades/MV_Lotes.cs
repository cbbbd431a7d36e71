/*
 * Carries one lot row between the additive-term screen and its services. ConsultarTermoAditivo
 * fills only the lot identity fields. PesquisarTermoAditivoLotes also fills the term link, the
 * packing and treatment data and the note.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.Entidades
{
    public class MV_Lotes
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public string DescricaoLote { get; set; }
        public string Safra { get; set; }
        public bool LoteSelecionado { get; set; }
        /// <summary>
        /// PesquisarTermoAditivoLotes sets this equal to Cod. GravarTermoAditivoLotes does not read
        /// it; it stores Cod as the lot code.
        /// </summary>
        public int CodLote { get; set; }
        public int CodTermoAditivo { get; set; }
        public int? NumeroEmbalagensOriginal { get; set; }
        public decimal? PesoEmbalagemOriginal { get; set; }
        public int? NumeroEmbalagensNovo { get; set; }
        public decimal? PesoEmbalagemNovo { get; set; }
        public DateTime? DataTratamento { get; set; }
        public int? CodSementesTratamentos { get; set; }

        public string ObservacaoTratamento { get; set; }
        public string Categoria { get; set; }
    }
}
