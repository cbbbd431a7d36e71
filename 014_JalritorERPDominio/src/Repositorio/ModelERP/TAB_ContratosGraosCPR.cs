/*
 * Holds one CPR grain contract record as a plain data class. Its fields other than Cod are
 * nullable, and nothing in it checks them. It carries three virtual collections,
 * TAB_ContratosGraosCPRArquivos, TAB_ContratosGraosCPRBaixas and
 * TAB_ContratosGraosReferenciasContratosGraosCPR, plus a single TAB_CulturasTiposGrao reference.
 * The constructor starts each collection as an empty HashSet.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;
    
    public partial class TAB_ContratosGraosCPR
    {
        public int Cod { get; set; }
        public Nullable<int> CodEmpresas { get; set; }
        public Nullable<int> CodNaturezaOperacao { get; set; }
        public Nullable<int> CodClientes { get; set; }
        public Nullable<int> CodClientesInscricoes { get; set; }
        public Nullable<int> CodClientesCorretora { get; set; }
        public Nullable<int> CodProdutos { get; set; }
        public Nullable<int> CodContratosGraosCPROrigem { get; set; }
        public Nullable<int> CodContratosGraosCPRFormas { get; set; }
        public Nullable<int> CodContratosModelos { get; set; }
        public Nullable<decimal> ComissaoCorretora { get; set; }
        public Nullable<decimal> ComissaoVendedor { get; set; }
        public Nullable<System.DateTime> Data { get; set; }
        public Nullable<System.DateTime> DataVencimento { get; set; }
        public Nullable<decimal> PercentualJuros { get; set; }
        public Nullable<decimal> PercentualAcrescimos { get; set; }
        /// <summary>
        /// Quantidade and QuantidadeBaixa are int, so fractional quantities cannot be stored here,
        /// unlike the decimal Quantidade of TAB_ContratosGraos.
        /// </summary>
        public Nullable<int> Quantidade { get; set; }
        public Nullable<int> QuantidadeBaixa { get; set; }
        public Nullable<short> Safra { get; set; }
        public Nullable<byte> TipoComissaoCorretora { get; set; }
        public Nullable<byte> TipoComissaoVendedor { get; set; }
        public Nullable<decimal> ValorSaca { get; set; }
        /// <summary>
        /// ValorTotal, ValorLiquido, ValorFunrural and ValorSenar are stored fields. The class
        /// never recomputes them when ValorSaca or Quantidade change.
        /// </summary>
        public Nullable<decimal> ValorTotal { get; set; }
        public Nullable<decimal> ValorLiquido { get; set; }
        public Nullable<decimal> ValorFunrural { get; set; }
        public Nullable<decimal> ValorSenar { get; set; }
        public Nullable<int> CodVendedores { get; set; }
        public Nullable<int> CodCulturasTiposGrao { get; set; }
    
        public virtual ICollection<TAB_ContratosGraosCPRArquivos> TAB_ContratosGraosCPRArquivos { get; set; }
        public virtual ICollection<TAB_ContratosGraosCPRBaixas> TAB_ContratosGraosCPRBaixas { get; set; }
        /// <summary>
        /// TAB_ContratosGraos also holds a collection of this same type, so these reference records
        /// can be reached from both contract classes.
        /// </summary>
        public virtual ICollection<TAB_ContratosGraosReferenciasContratosGraosCPR> TAB_ContratosGraosReferenciasContratosGraosCPR { get; set; }
        /// <summary>
        /// This reference is not set by the constructor and stays null until assigned.
        /// CodCulturasTiposGrao is a separate field that this class does not keep in step with it.
        /// </summary>
        public virtual TAB_CulturasTiposGrao TAB_CulturasTiposGrao { get; set; }
    
        public TAB_ContratosGraosCPR()
        {
            this.TAB_ContratosGraosCPRArquivos = new HashSet<TAB_ContratosGraosCPRArquivos>();
            this.TAB_ContratosGraosCPRBaixas = new HashSet<TAB_ContratosGraosCPRBaixas>();
            this.TAB_ContratosGraosReferenciasContratosGraosCPR = new HashSet<TAB_ContratosGraosReferenciasContratosGraosCPR>();
        }
    }
}
