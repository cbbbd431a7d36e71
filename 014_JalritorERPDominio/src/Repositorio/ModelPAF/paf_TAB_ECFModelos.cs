/*
 * Entity for a model that belongs to one paf_TAB_ECFMarcas row and owns many paf_TAB_ECFVersoes
 * rows.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
	using System.Collections.Generic;
	
    public class paf_TAB_ECFModelos
    {
        public paf_TAB_ECFModelos()
        {
            this.TAB_ECFVersoes = new HashSet<paf_TAB_ECFVersoes>();
        }
    
        public int Cod { get; set; }
        /// <summary>
        /// Foreign key to paf_TAB_ECFMarcas.Cod. The link is required, so it must match an existing
        /// row.
        /// </summary>
        public int CodECFMarcas { get; set; }
        public string Nome { get; set; }
        public string Tipo { get; set; }
    
        public virtual paf_TAB_ECFMarcas TAB_ECFMarcas { get; set; }
        public virtual ICollection<paf_TAB_ECFVersoes> TAB_ECFVersoes { get; set; }
    }
}
