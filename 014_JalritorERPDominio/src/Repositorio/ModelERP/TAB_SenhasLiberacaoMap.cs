/*
 * Maps TAB_SenhasLiberacao to the table of the same name, with Cod as primary key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_SenhasLiberacaoMap : EntityTypeConfiguration<TAB_SenhasLiberacao>
    {
        public TAB_SenhasLiberacaoMap()
        {
            ToTable("TAB_SenhasLiberacao");
            HasKey(s => s.Cod);
        }
    }
}
