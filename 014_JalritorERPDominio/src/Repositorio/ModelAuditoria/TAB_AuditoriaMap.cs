/*
 * Maps the audit entity onto table TAB_Auditoria in the default schema, keyed on Cod. Its text
 * columns are set to non-Unicode varchar of fixed maximum length, and the remaining properties
 * keep Entity Framework conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAuditoria
{
    internal class TAB_AuditoriaMap : EntityTypeConfiguration<TAB_Auditoria>
    {
        public TAB_AuditoriaMap()
        {
            // Table & Column Mappings
            ToTable("TAB_Auditoria");
            HasKey(k => k.Cod);

            // These lengths limit what the database column accepts; for example, Texto holds at
            // most 2000 characters and IP at most 20.
            Property(x => x.Acao).HasMaxLength(15).HasColumnType("varchar"); ;
            Property(x => x.Texto).HasMaxLength(2000).HasColumnType("varchar"); ;
            Property(x => x.Objeto).HasMaxLength(100).HasColumnType("varchar"); ;
            Property(x => x.Chave).HasMaxLength(30).HasColumnType("varchar"); ;
            Property(x => x.Pagina).HasMaxLength(100).HasColumnType("varchar"); ;
            Property(x => x.CodUsuarios);
            Property(x => x.CodigoUsuarioPortal);
            Property(x => x.Data);
            Property(x => x.IP).HasMaxLength(20).HasColumnType("varchar"); ;
        }
    }
}
