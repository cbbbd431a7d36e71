/*
 * Maps TAB_UsuariosPermissoesCRM to its same-named Entity Framework 6 table; Cod is set as the key
 * explicitly because EF's conventions would not choose it.
 */
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.ModelConfiguration.Conventions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosPermissoesCRMMap : EntityTypeConfiguration<TAB_UsuariosPermissoesCRM>
    {
        public TAB_UsuariosPermissoesCRMMap()
        {

            ToTable("TAB_UsuariosPermissoesCRM");            
            
            HasKey(s => s.Cod);
            

        }
    }
}
