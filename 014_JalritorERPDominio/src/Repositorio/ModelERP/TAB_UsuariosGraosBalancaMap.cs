/*
 * Maps TAB_UsuariosGraosBalanca to its same-named Entity Framework 6 table and makes Cod the
 * primary key, which EF's naming conventions would not pick.
 */
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.ModelConfiguration.Conventions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosGraosBalancaMap : EntityTypeConfiguration<TAB_UsuariosGraosBalanca>
    {
        public TAB_UsuariosGraosBalancaMap()
        {

            ToTable("TAB_UsuariosGraosBalanca");            
            
            HasKey(s => s.Cod);
            

        }
    }
}
