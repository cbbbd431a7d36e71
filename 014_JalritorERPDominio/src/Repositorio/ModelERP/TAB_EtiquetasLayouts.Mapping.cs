/*
 * Maps TAB_EtiquetasLayouts keyed by Cod, fixes the decimal precision of its measurement columns,
 * and makes it the required principal of TAB_EtiquetasLayoutsConfiguracoes through
 * CodEtiquetasLayouts. Cascade delete is off, so dependent TAB_EtiquetasLayoutsConfiguracoes rows
 * must be deleted before their layout row.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_EtiquetasLayoutsMap : EntityTypeConfiguration<TAB_EtiquetasLayouts> {

        public TAB_EtiquetasLayoutsMap() {

            // Table & Column Mappings
            this.ToTable("TAB_EtiquetasLayouts");
            this.HasKey(s => s.Cod);

            // Properties
            this.Property(s => s.Altura).HasPrecision(5, 2);
            // Altura and Largura use decimal(5,2): five digits with two after the point, so the
            // largest storable magnitude is 999.99.
            this.Property(s => s.Largura).HasPrecision(5, 2);
            // The margin and spacing columns use decimal(4,2), one digit narrower than the sizes,
            // which caps them at 99.99 instead of 999.99.
            this.Property(s => s.MargemBase).HasPrecision(4, 2);
            this.Property(s => s.MargemEsquerda).HasPrecision(4, 2);
            this.Property(s => s.EspacamentoHorizontal).HasPrecision(4, 2);
            this.Property(s => s.EspacamentoVertical).HasPrecision(4, 2);
            // FolhaLargura and FolhaAltura share the decimal(5,2) range of Altura and Largura.
            this.Property(s => s.FolhaLargura).HasPrecision(5, 2);
            this.Property(s => s.FolhaAltura).HasPrecision(5, 2);

            // Relationships
            this.HasMany(e => e.TAB_EtiquetasLayoutsConfiguracoes)
                .WithRequired(e => e.TAB_EtiquetasLayouts)
                .HasForeignKey(e => e.CodEtiquetasLayouts)
                .WillCascadeOnDelete(false);
        }

    }

}
