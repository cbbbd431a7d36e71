/*
 * Maps TAB_ConfiguradorSenhaUsuario to the table of the same name and makes Cod the primary key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ConfiguradorSenhaUsuarioMap : EntityTypeConfiguration<TAB_ConfiguradorSenhaUsuario>
    {

        public TAB_ConfiguradorSenhaUsuarioMap()
        {
            ToTable("TAB_ConfiguradorSenhaUsuario");

            HasKey(s => s.Cod);
        }
    }

}
