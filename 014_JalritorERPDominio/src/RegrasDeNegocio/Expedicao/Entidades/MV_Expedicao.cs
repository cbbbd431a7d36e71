/*
 * Carries one shipment as a flat view model: header fields, status and carrier codes with their
 * texts, totals, and lists of related codes.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Entidades
{
    public class MV_Expedicao
    {
        public int Cod { get; set; }
        /// <summary>
        /// Both dates are nullable and may be missing.
        /// </summary>
        public DateTime? Data { get; set; }
        public DateTime? DataSaida { get; set; }
        public int CodStatus { get; set; }
        /// <summary>
        /// None of the list properties is set up here, so each one stays null until a caller
        /// assigns it.
        /// </summary>
        public List<int> CodPedidos { get; set; }
        public string Status { get; set; }
        public int? CodStatusLogistica { get; set; }
        public string StatusLogistica { get; set; }
        public int? CodTransportador { get; set; }
        public string Transportador { get; set; }
        /// <summary>
        /// The totals are stored as they are given; nothing in this class computes them.
        /// </summary>
        public decimal QuantidadeTotal { get; set; }
        public decimal CubagemTotal { get; set; }
        public decimal PesoTotal { get; set; }
        public decimal ValorTotal { get; set; }
        public string Observacao { get; set; }
        public TipoExpedicao TipoExpedicao { get; set; }
        public int CodEmpresas { get; set; }
        public int CodFuncionarios { get; set; }
        public List<int> CodProdutos { get; set; }
        public List<int> CodPavimentos { get; set; }
        public List<int> CodFases { get; set; }
        public List<int> CodSubFases { get; set; }
        public string Identificacao { get; set; }
    }
}
