/*
 * Holds one grain contract record as a plain data class. Every field except Cod and the strings is
 * nullable, so an unset value reads as null rather than zero or false. Two virtual collections
 * hold its related file records and CPR-reference records. The constructor gives each collection
 * its own empty HashSet, so items can be added right after construction.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;
    
    public partial class TAB_ContratosGraos
    {
        public int Cod { get; set; }
        public Nullable<int> CodEmpresas { get; set; }
        public Nullable<int> CodClientes { get; set; }
        public Nullable<int> CodClientesEnderecosEntrega { get; set; }
        public Nullable<int> CodClientesCorretora { get; set; }
        public Nullable<int> CodProdutos { get; set; }
        public Nullable<int> CodContratosGraosCPRFormas { get; set; }
        public Nullable<decimal> ComissaoCorretora { get; set; }
        public Nullable<bool> Ativo { get; set; }
        public Nullable<System.DateTime> Data { get; set; }
        public Nullable<System.DateTime> DataVencimento { get; set; }
        /// <summary>
        /// Quantidade is decimal and Safra is a string here, unlike the int Quantidade and short
        /// Safra in TAB_ContratosGraosCPR, so copying values between the two needs conversion.
        /// </summary>
        public Nullable<decimal> Quantidade { get; set; }
        public Nullable<decimal> ValorUnitario { get; set; }
        public string Numero { get; set; }
        public string Safra { get; set; }
        public string TipoVC { get; set; }
        public Nullable<byte> TipoComissaoCorretora { get; set; }
        public Nullable<byte> TipoComissaoVendedor { get; set; }
        public Nullable<decimal> ComissaoVendedor { get; set; }
        public Nullable<int> CodVendedores { get; set; }
        public Nullable<int> CodNaturezaOperacao { get; set; }
    
        /// <summary>
        /// Both collection setters are public, so assigning null replaces the empty set the
        /// constructor made.
        /// </summary>
        public virtual ICollection<TAB_ContratosGraosArquivos> TAB_ContratosGraosArquivos { get; set; }
        public virtual ICollection<TAB_ContratosGraosReferenciasContratosGraosCPR> TAB_ContratosGraosReferenciasContratosGraosCPR { get; set; }
    
        public TAB_ContratosGraos()
        {
            this.TAB_ContratosGraosArquivos = new HashSet<TAB_ContratosGraosArquivos>();
            this.TAB_ContratosGraosReferenciasContratosGraosCPR = new HashSet<TAB_ContratosGraosReferenciasContratosGraosCPR>();
        }
    }
}
