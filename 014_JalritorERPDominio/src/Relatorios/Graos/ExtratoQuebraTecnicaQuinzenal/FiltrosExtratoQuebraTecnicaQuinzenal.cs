using System;
using System.Collections.Generic;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoQuebraTecnicaQuinzenal
{
    /// <summary>
    /// Filters of the fortnightly technical loss statement: the companies (the first gives the
    /// logo), the depositor and the product, a period or a harvest, and the captions printed.
    /// </summary>
    public class FiltrosExtratoQuebraTecnicaQuinzenal
    {
        public List<int> CodEmpresas { get; set; }
        public List<string> Empresa { get; set; }
        public int CodClientes { get; set; }
        public string ClienteCodigoDescricao { get; set; }
        public string InscricaoEstadual { get; set; }
        public int CodProdutos { get; set; }
        /// <summary>Harvest year; 0 is none.</summary>
        public int Safra { get; set; }
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
        public ModoImpressao ModoImpressao { get; set; }
    }
}
