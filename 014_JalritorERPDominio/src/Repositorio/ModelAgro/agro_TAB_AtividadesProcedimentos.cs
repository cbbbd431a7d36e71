/*
 * Lookup of procedures by code and description; each procedure holds the activities that refer to
 * it.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    public partial class agro_TAB_AtividadesProcedimentos
    {
        /// <summary>
        /// The collection starts empty, so activities can be added right away.
        /// </summary>
        public agro_TAB_AtividadesProcedimentos()
        {
            this.agro_TAB_Atividades = new HashSet<agro_TAB_Atividades>();
        }

        public int Cod { get; set; }
        public string Descricao { get; set; }

        public virtual ICollection<agro_TAB_Atividades> agro_TAB_Atividades { get; set; }
    }
}
