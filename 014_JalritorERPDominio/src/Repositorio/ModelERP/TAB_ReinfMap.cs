/*
 * Maps TAB_Reinf to the table of the same name, with Cod as primary key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ReinfMap : EntityTypeConfiguration<TAB_Reinf>
    {
        public TAB_ReinfMap()
        {
            ToTable("TAB_Reinf");
            HasKey(s => s.Cod);
        }
    }
}
