/*
 * Maps the TAB_AurynTabelasPrecos entity to the table of the same name and makes Cod its primary
 * key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_AurynTabelasPrecosMap : EntityTypeConfiguration<TAB_AurynTabelasPrecos>
    {
        public TAB_AurynTabelasPrecosMap()
        {
            ToTable("TAB_AurynTabelasPrecos");
            HasKey(s => s.Cod);
        }
    }
}
