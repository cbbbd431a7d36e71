/*
 * Maps TAB_UsuariosFuncionarios to its same-named Entity Framework 6 table, keyed by Cod.
 */
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.ModelConfiguration.Conventions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosFuncionariosMap : EntityTypeConfiguration<TAB_UsuariosFuncionarios>
    {
        public TAB_UsuariosFuncionariosMap()
        {

            ToTable("TAB_UsuariosFuncionarios");            
            
            // Cod matches neither Id nor TypeNameId, so EF would not infer it as the key.
            HasKey(s => s.Cod);
            

        }
    }
}
