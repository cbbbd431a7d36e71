/*
 * Maps TAB_UsuariosPermissoes to its same-named table, keyed by Cod, as parent of
 * TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas rows.
 */
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.ModelConfiguration.Conventions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosPermissoesMap : EntityTypeConfiguration<TAB_UsuariosPermissoes>
    {
        public TAB_UsuariosPermissoesMap()
        {

            ToTable("TAB_UsuariosPermissoes");            
            
            HasKey(s => s.Cod);

            // Each child must have a parent via CodUsuariosPermissoes; without cascade, deleting a
            // parent that still has children fails.
            this.HasMany(e => e.TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas).WithRequired(e => e.TAB_UsuariosPermissoes).HasForeignKey(e => e.CodUsuariosPermissoes).WillCascadeOnDelete(false);


        }
    }
}
