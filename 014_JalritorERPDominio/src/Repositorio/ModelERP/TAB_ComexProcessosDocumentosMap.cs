/*
 * Maps Comex process documents to TAB_ComexProcessosDocumentos with key Cod and declares no
 * properties or relationships.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    internal class TAB_ComexProcessosDocumentosMap : EntityTypeConfiguration<TAB_ComexProcessosDocumentos>
    {
        public TAB_ComexProcessosDocumentosMap()
        {
            this.ToTable("TAB_ComexProcessosDocumentos");
            // Primary Key
            this.HasKey(s => s.Cod);
        }
    }
}
