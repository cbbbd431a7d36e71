/*
 * Entity for a version that belongs to one paf_TAB_ECFModelos row and is referenced by many
 * paf_TAB_ECF rows.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
	using System.Collections.Generic;
	
    public class paf_TAB_ECFVersoes
    {
        public paf_TAB_ECFVersoes()
        {
            this.TAB_ECFs = new HashSet<paf_TAB_ECF>();
        }
    
        public int Cod { get; set; }
        /// <summary>
        /// Required foreign key to paf_TAB_ECFModelos.Cod, set in paf_TAB_ECFModelosMap.
        /// </summary>
        public int CodECFModelos { get; set; }
        public string Nome { get; set; }
    
        public virtual paf_TAB_ECFModelos TAB_ECFModelos { get; set; }
        public virtual ICollection<paf_TAB_ECF> TAB_ECFs { get; set; }
    }
}
