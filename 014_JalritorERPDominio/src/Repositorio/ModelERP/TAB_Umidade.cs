/*
 * Defines a band from PercentualInicial to PercentualFinal for a required CodEmpresas, optionally
 * tied to CodCulturasTiposUmidade, with an optional ValorTaxaRecebimentoSC for that band.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_Umidade
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public decimal PercentualInicial { get; set; }
        public decimal PercentualFinal { get; set; }
        public Nullable<int> CodCulturasTiposUmidade { get; set; }
        public Nullable<decimal> ValorTaxaRecebimentoSC { get; set; }
    }
}
