/*
 * Maps TAB_GerenciadoresComunicacaoWeb keyed by Cod and makes it the principal of two
 * relationships that do not cascade on delete. TAB_GerenciadoresComunicacaoWebImpressoras rows
 * must reference it, while TAB_Usuarios rows may.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_GerenciadoresComunicacaoWebMap : EntityTypeConfiguration<TAB_GerenciadoresComunicacaoWeb> {

        public TAB_GerenciadoresComunicacaoWebMap() {

            // Table & Column Mappings
            this.ToTable("TAB_GerenciadoresComunicacaoWeb");
            this.HasKey(s => s.Cod);

            // Relationships
            this.HasMany(e => e.TAB_GerenciadoresComunicacaoWebImpressoras)
                .WithRequired(e => e.TAB_GerenciadoresComunicacaoWeb)
                .HasForeignKey(e => e.CodGerenciadoresComunicacaoWeb)
                .WillCascadeOnDelete(false);

            // The relationship is optional, so TAB_Usuarios.CodGerenciadoresComunicacaoWeb is
            // nullable and a user row can exist without any TAB_GerenciadoresComunicacaoWeb row.
            this.HasMany(e => e.TAB_Usuarios)
                .WithOptional(e => e.TAB_GerenciadoresComunicacaoWeb)
                .HasForeignKey(e => e.CodGerenciadoresComunicacaoWeb)
                .WillCascadeOnDelete(false);
        }

    }

}
