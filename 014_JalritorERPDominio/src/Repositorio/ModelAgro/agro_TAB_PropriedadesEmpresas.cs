/*
 * Link row tying a property to a company, together with a user. CodEmpresas is required, while the
 * property and user keys may be null.
 */
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    public partial class agro_TAB_PropriedadesEmpresas
    {
        public int Cod { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public Nullable<int> CodPropriedades { get; set; }
        public int CodEmpresas { get; set; }

        public virtual Repositorio.ModelERP.TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual agro_TAB_Propriedades agro_TAB_Propriedades { get; set; }
        public virtual Repositorio.ModelERP.TAB_Empresas TAB_Empresas { get; set; }
    }
}
