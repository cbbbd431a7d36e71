/*
 * Flattened row for a comex process list. It carries the status with its colour and a finalised
 * flag, the numbers of the process and its documents, the parties with codes and descriptions,
 * shipping and arrival dates, ship, arrival place, exchange rate, comex type, note count, company,
 * freight, insurance and incoterm.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.Entidades
{
    public class MV_ComexProcessos
    {
        public int Cod { get; set; }
        public int CodProcessosComexStatus { get; set; }
        public string Status { get; set; }
        public string StatusCor { get; set; }
        public bool StatusFinalizado { get; set; }
        public string Numero { get; set; }
        public string NumeroOrigem { get; set; }
        /// <summary>
        /// The exporter, importer, buyer and agent codes are nullable, so a process row may lack
        /// any of them.
        /// </summary>
        public int? CodExportador { get; set; }
        public string DescricaoExportador { get; set; }
        public int? CodImportador { get; set; }
        public int? CodComprador { get; set; }
        public string NumeroProforma { get; set; }
        public int HC { get; set; }
        public string Situacao { get; set; }
        public string NumeroBL { get; set; }
        public string ToolTipBL { get; set; }
        public bool BLAgrupado { get; set; }
        public int? CodAgente { get; set; }
        public string DescricaoAgente { get; set; }
        public string NumeroDI { get; set; }
        /// <summary>
        /// Despite the `Cor` suffix, this holds a `TipoCanal` value, not a colour string.
        /// </summary>
        public TipoCanal NumeroDICor { get; set; }
        public DateTime? DataEmbarque { get; set; }
        public DateTime? DataChegada { get; set; }
        public string Navio { get; set; }
        public string NumeroCommercialInvoice { get; set; }
        public string NumeroPedido { get; set; }
        public string NumeroDA { get; set; }
        public string LocalChegada { get; set; }
        /// <summary>
        /// A null `Cambio` means no exchange rate is set.
        /// </summary>
        public decimal? Cambio { get; set; }
        public TipoComex TipoComex { get; set; }
        public int QuantidadeNota { get; set; }
        public int CodEmpresas { get; set; }
        public decimal FreteMaritimo { get; set; }
        public decimal Seguro { get; set; }
        /// <summary>
        /// The incoterm is held as a plain int, not as a typed enum.
        /// </summary>
        public int Incoterm { get; set; }
    }
}
