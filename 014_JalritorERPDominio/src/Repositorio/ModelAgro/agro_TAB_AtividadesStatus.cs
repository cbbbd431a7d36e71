/*
 * Status lookup shared by two kinds of rows: both activities and Empreendimentos point back here.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    public partial class agro_TAB_AtividadesStatus
    {
        /// <summary>
        /// Both collections start empty, so either side can be added to without a null check.
        /// </summary>
        public agro_TAB_AtividadesStatus()
        {
            this.agro_TAB_Atividades = new HashSet<agro_TAB_Atividades>();
            this.agro_TAB_Empreendimentos = new HashSet<agro_TAB_Empreendimentos>();
        }

        public int Cod { get; set; }
        public string Descricao { get; set; }

        public virtual ICollection<agro_TAB_Atividades> agro_TAB_Atividades { get; set; }
        public virtual ICollection<agro_TAB_Empreendimentos> agro_TAB_Empreendimentos { get; set; }
    }
}
