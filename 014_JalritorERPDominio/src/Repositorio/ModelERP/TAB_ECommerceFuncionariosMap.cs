/*
 * Maps TAB_ECommerceFuncionarios to the table of the same name, using Cod as the primary key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ECommerceFuncionariosMap : EntityTypeConfiguration<TAB_ECommerceFuncionarios>
    {

        public TAB_ECommerceFuncionariosMap()
        {
            ToTable("TAB_ECommerceFuncionarios");

            HasKey(s => s.Cod);
        }
    }

}
