/*
 * Entity for a cash-closing record tied to one company, one bank and one creating user by integer
 * keys, each with a matching navigation property. It has a status and owns two child collections:
 * entries, which link back through their own foreign key, and the related "cego" records.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Collections.Generic;
    
    public class TAB_FinanceiroBancosCaixaFechamento
    {
        public TAB_FinanceiroBancosCaixaFechamento()
        {
            // Only this collection is created here, so new instances can take items at once. The
            // entries collection stays null until something assigns it.
            this.TAB_FinanceiroBancosCaixaCego = new HashSet<TAB_FinanceiroBancosCaixaCego>();
        }
    
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodBancos { get; set; }
        public int CodUsuariosCriacao { get; set; }
        public StatusCaixa Status { get; set; }
    
        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Bancos TAB_Bancos { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual ICollection<TAB_FinanceiroBancosCaixaFechamentoLancamento> TAB_FinanceiroBancosCaixaFechamentoLancamento { get; set; }
        public virtual ICollection<TAB_FinanceiroBancosCaixaCego> TAB_FinanceiroBancosCaixaCego { get; set; }
    }
}
