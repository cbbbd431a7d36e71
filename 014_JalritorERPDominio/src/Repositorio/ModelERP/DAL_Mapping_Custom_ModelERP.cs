/*
 * Maps five Sigi entity types to same-named tables through Entity Framework 6 Code First fluent
 * configuration, each keyed on its Cod property. Each class keeps all of its settings in its
 * constructor. The only relationship set up here links TAB_SigiPendencias to its
 * TAB_SigiPendenciasProdutos rows.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // TAB_SigiPendenciasProdutos
    internal class TAB_SigiPendenciasProdutosMap : EntityTypeConfiguration<TAB_SigiPendenciasProdutos>
    {
        public TAB_SigiPendenciasProdutosMap()
        {
            // TABELA
            this.ToTable("TAB_SigiPendenciasProdutos");
            this.HasKey(s => s.Cod);
        }
    }

    // TAB_SigiPendencias
    internal class TAB_SigiPendenciasMap : EntityTypeConfiguration<TAB_SigiPendencias>
    {
        /// <summary>
        /// Every TAB_SigiPendenciasProdutos row must point at a TAB_SigiPendencias row through
        /// CodSigiPendencias. EF6 would cascade deletes on a required link by convention, so the
        /// explicit false below means a pendency that still has product rows must have them removed
        /// first.
        /// </summary>
        public TAB_SigiPendenciasMap()
        {
            // TABELA
            this.ToTable("TAB_SigiPendencias");
            this.HasKey(s => s.Cod);

            // RELAÇÕES //
            this.HasMany(e => e.TAB_SigiPendenciasProdutos).WithRequired(e => e.TAB_SigiPendencias).HasForeignKey(e => e.CodSigiPendencias).WillCascadeOnDelete(false);
        }
    }

    // TAB_SigiClientes
    internal class TAB_SigiClientesMap : EntityTypeConfiguration<TAB_SigiClientes>
    {
        public TAB_SigiClientesMap()
        {
            // TABELA
            this.ToTable("TAB_SigiClientes");
            this.HasKey(s => s.Cod);
        }
    }

    // TAB_SigiProdutos
    internal class TAB_SigiProdutosMap : EntityTypeConfiguration<TAB_SigiProdutos>
    {
        /// <summary>
        /// No relationship is configured for TAB_SigiProdutos here, so it gets only its table name
        /// and Cod key.
        /// </summary>
        public TAB_SigiProdutosMap()
        {
            // TABELA
            this.ToTable("TAB_SigiProdutos");
            this.HasKey(s => s.Cod);
        }
    }

    // TAB_SigiConfiguracoes
    internal class TAB_SigiConfiguracoesMap : EntityTypeConfiguration<TAB_SigiConfiguracoes>
    {
        public TAB_SigiConfiguracoesMap()
        {
            // TABELA
            this.ToTable("TAB_SigiConfiguracoes");
            this.HasKey(s => s.Cod);
        }
    }
}
