/*
 * Maps TAB_NumeracaoDocumentos to the table of the same name and declares Cod as its primary key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_NumeracaoDocumentosMap : EntityTypeConfiguration<TAB_NumeracaoDocumentos>
    {
        public TAB_NumeracaoDocumentosMap()
        {
            ToTable("TAB_NumeracaoDocumentos");
            HasKey(s => s.Cod);
            
        }
    }
}
