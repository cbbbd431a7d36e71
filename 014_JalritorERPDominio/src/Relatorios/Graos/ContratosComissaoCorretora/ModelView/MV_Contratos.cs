/*
 * One contract row of the commission report, bound to the "MV_Contratos" data source. It holds the
 * parties, dates, quantities and value, plus the commission settings for both broker and seller
 * and the type and rate picked by analysis type.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ContratosComissaoCorretora.ModelView
{
    public class MV_Contratos
    {
        public int Codigo { get; set; }
        public string NumeroContratoOrigem { get; set; }
        public string TipoContrato { get; set; }
        public int? CodClientes { get; set; }
        public string Cliente { get; set; }
        public int CodClientesCorretora { get; set; }
        public string ClienteCorretora { get; set; }
        /// <summary>
        /// Vendedor é cliente com determinado cadastro
        /// </summary>
        public int CodVendedores { get; set; }
        public string Vendedor { get; set; }
        public string DescricaoAgrupamento { get; set; }
        public int CodAgrupamento { get; set; }
        public DateTime? Data { get; set; }
        public DateTime? Vencimento { get; set; }
        public int Quantidade { get; set; }
        public int? QuantidadeEntregue { get; set; }
        public int Saldo { get;set;}
        public decimal Valor { get; set; }
        public decimal ValorComissao { get; set; }
        /// <summary>
        /// Raw type codes, where 0 means by value, as RetornaTipoComissaoContrato reads them.
        /// </summary>
        public byte TipoComissaoCorretora { get; set; }
        public byte TipoComissaoVendedor { get; set; }
        public decimal ComissaoCorretora { get; set; }
        public decimal ComissaoVendedor { get; set; }
        /// <summary>
        /// Text form of the chosen commission type, in the same words RetornaTipoComissaoContrato
        /// returns ("Valor" or "Quant.Sc").
        /// </summary>
        public string TipoComissaoContrato { get; set; }
        public decimal ComissaoContrato { get; set; }
    }
}
