/*
 * Holds one REINF event query result as a flat record: the event and its ids, the document,
 * processing time, receipt and protocol numbers, return code, statuses and period. CodRetorno is a
 * plain int here, so unlike Reinf.CodRetorno it cannot represent an absent code.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades
{
    public class MV_ConsultaReinf
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public string Evento { get; set; }
        public string IDEvento { get; set; }
        public string IDEventoExcluido { get; set; }
        public string Documento { get; set; }
        public DateTime? DataHoraProcesso { get; set; }
        public string NumeroRecibo { get; set; }
        public string NumeroProtocoloEntrada { get; set; }
        public string ProtocoloEnvioLote { get; set; }
        public int CodRetorno { get; set; }
        public string Situacao { get; set; }
        public string SituacaoFechamento { get; set; }
        public string PeriodoApuracao { get; set; }
    }
}
