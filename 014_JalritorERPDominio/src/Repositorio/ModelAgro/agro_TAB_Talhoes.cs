/*
 * Row owned by one company and one property, and both keys are required. It lists activities that
 * point at it directly, activities joined via agro_TAB_AtividadesTalhoes, and its Empreendimentos
 * links via agro_TAB_EmpreendimentosTalhoes.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    public partial class agro_TAB_Talhoes
    {
        /// <summary>
        /// The three collections start empty, so related rows can be added without a null check.
        /// </summary>
        public agro_TAB_Talhoes()
        {
            this.agro_TAB_Atividades = new HashSet<agro_TAB_Atividades>();
            this.agro_TAB_AtividadesTalhoes = new HashSet<agro_TAB_AtividadesTalhoes>();
            this.agro_TAB_EmpreendimentosTalhoes = new HashSet<agro_TAB_EmpreendimentosTalhoes>();
        }

        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodPropriedades { get; set; }
        public string Descricao { get; set; }

        public virtual agro_TAB_Propriedades agro_TAB_Propriedades { get; set; }
        public virtual Repositorio.ModelERP.TAB_Empresas TAB_Empresas { get; set; }
        public virtual ICollection<agro_TAB_Atividades> agro_TAB_Atividades { get; set; }
        public virtual ICollection<agro_TAB_AtividadesTalhoes> agro_TAB_AtividadesTalhoes { get; set; }
        public virtual ICollection<agro_TAB_EmpreendimentosTalhoes> agro_TAB_EmpreendimentosTalhoes { get; set; }
    }
}
