/*
 * Entity with a Cod key, a name and its models. The constructor starts the models set empty, so a
 * new instance never holds null there.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
	using System.Collections.Generic;
	
    public class paf_TAB_ECFMarcas
    {
        public paf_TAB_ECFMarcas()
        {
            this.TAB_ECFModelos = new HashSet<paf_TAB_ECFModelos>();
        }
    
        public int Cod { get; set; }
        public string Nome { get; set; }
    
        public virtual ICollection<paf_TAB_ECFModelos> TAB_ECFModelos { get; set; }
    }
}
