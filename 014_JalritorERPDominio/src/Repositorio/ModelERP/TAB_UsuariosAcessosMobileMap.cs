/*
 * Tells Entity Framework that TAB_UsuariosAcessosMobile is stored in the same-named table and
 * identified by its Cod column alone.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosAcessosMobileMap : EntityTypeConfiguration<TAB_UsuariosAcessosMobile>
    {
        public TAB_UsuariosAcessosMobileMap()
        {
            ToTable("TAB_UsuariosAcessosMobile");
            HasKey(s => new { s.Cod, });
        }
    }
}
