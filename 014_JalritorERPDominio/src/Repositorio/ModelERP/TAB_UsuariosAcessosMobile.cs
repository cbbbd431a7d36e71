/*
 * Pairs a nullable CodMenuMobile value with a nullable CodUsuarios value, plus references to
 * TAB_MenuMobile and TAB_Usuarios objects.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_UsuariosAcessosMobile
    {
        public int Cod { get; set; }
        public Nullable<int> CodMenuMobile { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
    
        public virtual TAB_MenuMobile TAB_MenuMobile { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
    }
}
