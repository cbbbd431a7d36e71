// Members of TAB_AutorizacaoFaturamentoNewItens that the royalty credit write-off of a billing
// authorisation item (RegrasDeNegocio/Graos/AutorizacaoFaturamento) reads and writes; the map
// leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_AutorizacaoFaturamentoNewItens
    {
        public int CodAutorizacaoFaturamentoNew { get; set; }
        public decimal? Quantidade { get; set; }
        public bool? RegistrarBaixaCreditosRoyaltiesRalsarex { get; set; }
        public string IDBaixaCreditosRoyaltiesRalsarex { get; set; }
        public int? QuantidadeBaixaCreditosRoyaltiesRalsarex { get; set; }
        public byte? StatusBaixaCreditosRoyaltiesRalsarex { get; set; }
        public string MensagemBaixaCreditosRoyaltiesRalsarex { get; set; }
        public DateTime? DataBaixaCreditosRoyaltiesRalsarex { get; set; }
    }
}
