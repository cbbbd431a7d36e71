/*
 * Property record that activities, Empreendimentos and Talhoes refer to.
 * agro_TAB_PropriedadesEmpresas ties it to companies, and it also references a city.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    public partial class agro_TAB_Propriedades
    {
        /// <summary>
        /// All four collections start empty, so related rows can be added without a null check.
        /// </summary>
        public agro_TAB_Propriedades()
        {
            this.agro_TAB_Atividades = new HashSet<agro_TAB_Atividades>();
            this.agro_TAB_Empreendimentos = new HashSet<agro_TAB_Empreendimentos>();
            this.agro_TAB_Talhoes = new HashSet<agro_TAB_Talhoes>();
            this.agro_TAB_PropriedadesEmpresas = new HashSet<agro_TAB_PropriedadesEmpresas>();
        }

        public int Cod { get; set; }
        public string Descricao { get; set; }
        /// <summary>
        /// Nullable, unlike the required CodPropriedades on Empreendimentos and Talhoes.
        /// </summary>
        public Nullable<int> CodPropriedades { get; set; }

        public virtual Repositorio.ModelERP.TAB_Cidades TAB_Cidades { get; set; }
        public virtual ICollection<agro_TAB_Atividades> agro_TAB_Atividades { get; set; }
        public virtual ICollection<agro_TAB_Empreendimentos> agro_TAB_Empreendimentos { get; set; }
        public virtual ICollection<agro_TAB_Talhoes> agro_TAB_Talhoes { get; set; }
        public virtual ICollection<agro_TAB_PropriedadesEmpresas> agro_TAB_PropriedadesEmpresas { get; set; }
    }
}
