/*
 * Maps the SIGEP contract entities with EF6 fluent configuration. Contracts own posting cards,
 * cards own services, and a TAB_SIGEPObjetos row requires a contract, a card and a service, with
 * an optional pre-listing. Pre-listings likewise require both a contract and a card. Every
 * relationship is declared from the principal's collection side, and each one has cascade delete
 * turned off.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // TAB_SIGEPContratos
    internal class TAB_SIGEPContratosMap : EntityTypeConfiguration<TAB_SIGEPContratos>
    {
        public TAB_SIGEPContratosMap()
        {
            // TABELA
            this.ToTable("TAB_SIGEPContratos");
            this.HasKey(s => s.Cod);

            // RELAÇÕES //
            this.HasMany(e => e.TAB_SIGEPContratosCartaoPostagem).WithOptional(e => e.TAB_SIGEPContratos).HasForeignKey(e => e.CodSIGEPContratos).WillCascadeOnDelete(false);
            // An object row reaches its contract both directly and through its posting card. With
            // cascade on for both links, SQL Server would see multiple cascade paths to the same
            // row and refuse the constraints, and the false setting avoids that.
            this.HasMany(e => e.TAB_SIGEPObjetos).WithRequired(e => e.TAB_SIGEPContratos).HasForeignKey(e => e.CodSIGEPContratos).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_SIGEPPreListagemPostagem).WithRequired(e => e.TAB_SIGEPContratos).HasForeignKey(e => e.CodSIGEPContratos).WillCascadeOnDelete(false);
        }
    }

    // TAB_SIGEPContratosCartaoPostagem
    internal class TAB_SIGEPContratosCartaoPostagemMap : EntityTypeConfiguration<TAB_SIGEPContratosCartaoPostagem>
    {
        /// <summary>
        /// A card's link to its contract is optional, as set in TAB_SIGEPContratosMap, so a card's
        /// CodSIGEPContratos may be null. Services, objects and pre-listings, in contrast, must
        /// each name a card.
        /// </summary>
        public TAB_SIGEPContratosCartaoPostagemMap()
        {
            // TABELA
            this.ToTable("TAB_SIGEPContratosCartaoPostagem");
            this.HasKey(s => s.Cod);

            // RELAÇÕES //
            this.HasMany(e => e.TAB_SIGEPContratosCartaoPostagemServicos).WithRequired(e => e.TAB_SIGEPContratosCartaoPostagem).HasForeignKey(e => e.CodSIGEPContratosCartaoPostagem).WillCascadeOnDelete(false);
            // Objects also require a service through TAB_SIGEPContratosCartaoPostagemServicosMap.
            // An object whose service belongs to another card would still satisfy these
            // constraints, because nothing here ties the two together.
            this.HasMany(e => e.TAB_SIGEPObjetos).WithRequired(e => e.TAB_SIGEPContratosCartaoPostagem).HasForeignKey(e => e.CodSIGEPContratosCartaoPostagem).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_SIGEPPreListagemPostagem).WithRequired(e => e.TAB_SIGEPContratosCartaoPostagem).HasForeignKey(e => e.CodSIGEPContratosCartaoPostagem).WillCascadeOnDelete(false);
        }
    }

    // TAB_SIGEPContratosCartaoPostagemServicos
    internal class TAB_SIGEPContratosCartaoPostagemServicosMap : EntityTypeConfiguration<TAB_SIGEPContratosCartaoPostagemServicos>
    {
        public TAB_SIGEPContratosCartaoPostagemServicosMap()
        {
            // TABELA
            this.ToTable("TAB_SIGEPContratosCartaoPostagemServicos");
            this.HasKey(s => s.Cod);

            // RELAÇÕES //
            this.HasMany(e => e.TAB_SIGEPObjetos).WithRequired(e => e.TAB_SIGEPContratosCartaoPostagemServicos).HasForeignKey(e => e.CodSIGEPContratosCartaoPostagemServicos).WillCascadeOnDelete(false);
        }
    }

    // TAB_SIGEPObjetos
    internal class TAB_SIGEPObjetosMap : EntityTypeConfiguration<TAB_SIGEPObjetos>
    {
        public TAB_SIGEPObjetosMap()
        {
            // TABELA
            this.ToTable("TAB_SIGEPObjetos");
            this.HasKey(s => s.Cod);

            // PROPRIEDADES //
            this.Property(e => e.ValorDeclarado).HasPrecision(9, 2);
            // decimal(9,2) keeps two fractional digits and at most seven integer digits, so
            // ValorDeclarado and ValorACobrar can hold values no larger in magnitude than
            // 9999999.99.
            this.Property(e => e.ValorACobrar).HasPrecision(9, 2);
        }
    }

    // TAB_SIGEPPreListagemPostagem
    internal class TAB_SIGEPPreListagemPostagemMap : EntityTypeConfiguration<TAB_SIGEPPreListagemPostagem>
    {
        public TAB_SIGEPPreListagemPostagemMap()
        {
            // TABELA
            this.ToTable("TAB_SIGEPPreListagemPostagem");
            // CodSIGEPPreListagemPostagem is nullable because the link is optional, so objects can
            // exist before they belong to any pre-listing. Cascade is already off by convention
            // for optional links, so the false setting only states it.
            this.HasKey(s => s.Cod);

            // RELAÇÕES //
            this.HasMany(e => e.TAB_SIGEPObjetos).WithOptional(e => e.TAB_SIGEPPreListagemPostagem).HasForeignKey(e => e.CodSIGEPPreListagemPostagem).WillCascadeOnDelete(false);
        }
    }
}
