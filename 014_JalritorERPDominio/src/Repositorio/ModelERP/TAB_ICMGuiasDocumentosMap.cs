/*
 * Maps TAB_ICMGuiasDocumentos to the table of the same name for Entity Framework 6, with Cod as
 * the single-column primary key.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ICMGuiasDocumentosMap : EntityTypeConfiguration<TAB_ICMGuiasDocumentos>
    {
        public TAB_ICMGuiasDocumentosMap()
        {
            ToTable("TAB_ICMGuiasDocumentos");
            HasKey(s => new { s.Cod });
            
            
        }
    }
}
