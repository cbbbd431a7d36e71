/*
 * Data model row that belongs to one property and one status. It groups activities and, through
 * agro_TAB_EmpreendimentosTalhoes, the Talhoes it covers.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    public partial class agro_TAB_Empreendimentos
    {
        public agro_TAB_Empreendimentos()
        {
            // The collections start empty rather than null.
            this.agro_TAB_Atividades = new HashSet<agro_TAB_Atividades>();
            this.agro_TAB_EmpreendimentosTalhoes = new HashSet<agro_TAB_EmpreendimentosTalhoes>();
        }

        public int Cod { get; set; }
        public int CodPropriedades { get; set; }
        /// <summary>
        /// A plain int, so every row carries a status, reached through agro_TAB_AtividadesStatus.
        /// </summary>
        public int CodStatus { get; set; }
        public string Descricao { get; set; }

        public virtual agro_TAB_AtividadesStatus agro_TAB_AtividadesStatus { get; set; }
        public virtual agro_TAB_Propriedades agro_TAB_Propriedades { get; set; }
        public virtual ICollection<agro_TAB_Atividades> agro_TAB_Atividades { get; set; }
        public virtual ICollection<agro_TAB_EmpreendimentosTalhoes> agro_TAB_EmpreendimentosTalhoes { get; set; }
    }
}
