/*
 * Maps TAB_UsuariosPreVendaStatus to the same-named Entity Framework 6 table, with Cod declared as
 * key because it fits neither Id nor TypeNameId.
 */
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.ModelConfiguration.Conventions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosPreVendaStatusMap : EntityTypeConfiguration<TAB_UsuariosPreVendaStatus>
    {
        public TAB_UsuariosPreVendaStatusMap()
        {

            ToTable("TAB_UsuariosPreVendaStatus");            
            
            HasKey(s => s.Cod);
            

        }
    }
}
