/*
 * Entity with a Cod key, a description and a UsadoPAFECF flag. It is linked to many
 * paf_TAB_OperacoesNaoFiscais rows, and that set starts empty.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
	using System.Collections.Generic;
	
    public class paf_TAB_ECFTiposDocumentos
    {
        public paf_TAB_ECFTiposDocumentos()
        {
            this.TAB_OperacoesNaoFiscais = new HashSet<paf_TAB_OperacoesNaoFiscais>();
        }
    
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public bool UsadoPAFECF { get; set; }
    
        public virtual ICollection<paf_TAB_OperacoesNaoFiscais> TAB_OperacoesNaoFiscais { get; set; }
    }
}
