/*
 * Maps client occurrences to TAB_ClientesOcorrencias with key Cod and sets no further column or
 * relationship rules.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    internal class TAB_ClientesOcorrenciasMap : EntityTypeConfiguration<TAB_ClientesOcorrencias>
    {
        public TAB_ClientesOcorrenciasMap()
        {
            this.ToTable("TAB_ClientesOcorrencias");
            // Primary Key
            this.HasKey(s => s.Cod);
        }
    }
}
