/*
 * Configures Entity Framework to map TAB_UsuariosBibliotecaConteudoStatusCRM to the table of that
 * name, using Cod as the primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosBibliotecaConteudoStatusCRMMap : EntityTypeConfiguration<TAB_UsuariosBibliotecaConteudoStatusCRM>
    {
        public TAB_UsuariosBibliotecaConteudoStatusCRMMap()
        {
            ToTable("TAB_UsuariosBibliotecaConteudoStatusCRM");

            HasKey(s => s.Cod);
        }
    }
}
