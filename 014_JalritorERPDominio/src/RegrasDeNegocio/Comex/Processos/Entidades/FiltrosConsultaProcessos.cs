/*
 * Collects the criteria for a comex process search. These are free-text search, status, comex
 * type, shipping and arrival dates, storage place, exporter, importer, buyer, brand and product
 * codes, container, sort column and direction, print mode, company and a list of incoterm codes.
 */
using System;
using System.Collections.Generic;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.Entidades
{
    public class FiltrosConsultaProcessos
    {
        public FiltrosConsultaProcessos()
        {
            // The list starts empty so that callers can add incoterm codes without a null check.
            Incoterm = new List<int>();
        }
        public string Pesquisa { get; set; }
        public int CodComexProcessosStatus { get; set; }
        public TipoComex TipoComex { get; set; }
        public DateTime? DataEmbarque { get; set; }
        public DateTime? DataChegada { get; set; }
        public string LocalArmazenagem { get; set; }
        public int CodExportador { get; set; }
        public int CodImportador { get; set; }
        public int CodComprador { get; set; }
        public int CodProdutosMarcas { get; set; }
        public int CodProdutos { get; set; }
        public string Container { get; set; }
        public string Ordem { get; set; }
        /// <summary>
        /// Null means no sort direction was chosen. `SortDirection` comes from
        /// `System.Web.UI.WebControls`.
        /// </summary>
        public SortDirection? DirecaoOrdem { get; set; }
        public ModoImpressao ModoImpressao { get; set; }
        public int CodEmpresas { get; set; }
        public List<int> Incoterm { get; set; }
    }
}
