/*
 * Holds one chart-of-accounts entry: the account as text, a required plan code, a description, a
 * financial grouping, and nullable options and type codes. It links to contracts, bank or cash
 * records, accounting entries, automatic CT-e posting routines and comex expenses. The constructor
 * starts four of those collections as empty HashSets so they can be added to at once.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;
    
    public partial class TAB_ContabilidadePlanoContas
    {
        public TAB_ContabilidadePlanoContas()
        {
            this.TAB_Contratos = new HashSet<TAB_Contratos>();
            this.TAB_FinanceiroBancosCaixa = new HashSet<TAB_FinanceiroBancosCaixa>();
            this.TAB_Contabilidade = new HashSet<TAB_Contabilidade>();
            this.TAB_RotinasAutomaticasLancamentoCte = new HashSet<TAB_RotinasAutomaticasLancamentoCte>();
        }
    
        public int Cod { get; set; }
        /// <summary>
        /// Conta is kept as a string, so any leading zeros or separators are preserved, whereas
        /// CodPlanos is a required int.
        /// </summary>
        public string Conta { get; set; }
        public int CodPlanos { get; set; }
        public string Descricao { get; set; }
        public string AgrupamentoFinanceiro { get; set; }
        /// <summary>
        /// These nullable flags give three states, with null distinct from false, so callers must
        /// decide how to treat null.
        /// </summary>
        public Nullable<bool> NaoListarLivroFiscalCaixa { get; set; }
        public Nullable<byte> TipoDespesa { get; set; }
        public Nullable<bool> IncluirCalculoPDAGROMS { get; set; }
        public Nullable<bool> IncluirMovimentoContabilLCDPR { get; set; }
        public Nullable<bool> BloquearLancamentosFinanceiro { get; set; }
        public Nullable<byte> TipoAnalize { get; set; }
    
        /// <summary>
        /// These collections are virtual, so a derived class can override them.
        /// </summary>
        public virtual ICollection<TAB_ComexDespesas> TAB_ComexDespesas { get; set; }
        public virtual ICollection<TAB_Contabilidade> TAB_Contabilidade { get; set; }
        public virtual ICollection<TAB_Contratos> TAB_Contratos { get; set; }
        public virtual ICollection<TAB_FinanceiroBancosCaixa> TAB_FinanceiroBancosCaixa { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasLancamentoCte> TAB_RotinasAutomaticasLancamentoCte { get; set; }
    }
}
