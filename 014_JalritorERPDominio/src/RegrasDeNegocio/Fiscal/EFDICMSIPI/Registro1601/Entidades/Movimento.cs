/*
 * Flat data holder for one movement: its company, origin, date, number, client, the intermediary
 * participant keys, and the gross sales, gross service and other totals. It has no logic, and
 * every value except CodEmpresas and Numero can be null.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601.Entidades
{
    public class Movimento
    {
        public int CodEmpresas { get; set; }
        public string Origem { get; set; }
        public DateTime? Data { get; set; }
        public long Numero { get; set; }
        public int? CodClientes { get; set; }
        public string NomeCliente { get; set; }
        public int? CodParticipanteIntermediadorPagamento { get; set; }
        public int? CodParticipanteIntermediadorPTransacao { get; set; }
        public decimal? ValorBrutoVendas { get; set; }
        public decimal? ValorBrutoPrestacaoServico { get; set; }
        public decimal? ValorTotalOutros { get; set; }
    }
}
