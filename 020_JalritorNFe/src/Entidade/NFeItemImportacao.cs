/*
 * Describes one import record together with its list of additions. Each ImportacaoAdicao is a
 * plain value holder.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.NF_e.Entidade
{
    public class NFeItemImportacao
    {
        public NFeItemImportacao()
        {
            // The list is created empty, so callers can add entries at once, though its public
            // setter still allows it to be replaced or set to null.
            ListaAdicao = new List<ImportacaoAdicao>();
        }        
        public string NumeroDocumento { get; set; }        
        /// <summary>
        /// Both dates are non-nullable DateTime, so an unset one reads as DateTime.MinValue rather
        /// than empty.
        /// </summary>
        public DateTime DataRegistro { get; set; }        
        public string LocalDesembaraco { get; set; }        
        public string UfDesembaraco { get; set; }        
        public DateTime DataDesembaraco { get; set; }        
        public int TipoViaTransporte { get; set; }        
        public int TipoIntermedio { get; set; }        
        public string UFTerceiro { get; set; }        
        public string CodExportador { get; set; }        
        public string CNPJ { get; set; }        
        public decimal ValorAFRMM { get; set; }
        public List<ImportacaoAdicao> ListaAdicao { get; set; }        

    }

    public class ImportacaoAdicao
    {
        public int NumeroAdicao { get; set; }
        public decimal ValorDesconto { get; set; }
        public string CodFabricanteEstrangeiro { get; set; }
        public string NumeroDrawn { get; set; }
    }
}
