/*
 * Link row joining an Empreendimentos row to a Talhoes row, also recording a user. All three keys
 * are nullable, so a link may lack any side.
 */
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    public partial class agro_TAB_EmpreendimentosTalhoes
    {
        public int Cod { get; set; }
        public Nullable<int> CodEmpreendimentos { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public Nullable<int> CodTalhoes { get; set; }

        public virtual agro_TAB_Empreendimentos agro_TAB_Empreendimentos { get; set; }
        public virtual agro_TAB_Talhoes agro_TAB_Talhoes { get; set; }
        public virtual Repositorio.ModelERP.TAB_Usuarios TAB_Usuarios { get; set; }
    }
}
