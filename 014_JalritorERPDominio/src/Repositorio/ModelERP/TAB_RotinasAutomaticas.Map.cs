/*
 * Groups the Entity Framework mappings for the automatic-routine tables: each class binds one
 * entity to its same-named table keyed on Cod, and some also declare one-to-many links. The Botrix
 * mappings form a three-level chain, routine to data set to expression, each level with a required
 * foreign key. The Giver and CancelamentoDocumentos mappings hang child lists off a parent. Every
 * relationship here turns cascade delete off, so the database doesn't delete child rows along with
 * their parent.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Only table and key are set here, so every other column of TAB_RotinasAutomaticas is mapped
    /// by Entity Framework conventions.
    /// </summary>
    class TAB_RotinasAutomaticasMap : EntityTypeConfiguration<TAB_RotinasAutomaticas>
    {
        public TAB_RotinasAutomaticasMap()
        {
            this.ToTable("TAB_RotinasAutomaticas");
            this.HasKey(s => s.Cod);
        }
    }
    /// <summary>
    /// Standalone mapping with only table and key configured.
    /// </summary>
    class TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacaoMap : EntityTypeConfiguration<TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao>
    {
        public TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacaoMap()
        {
            this.ToTable("TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao");
            this.HasKey(s => s.Cod);
        }
    }
    /// <summary>
    /// This class only sets table and key, because the link to TAB_RotinasAutomaticasGiver is
    /// declared on that parent's map.
    /// </summary>
    class TAB_RotinasAutomaticasGiverNaturezasOperacoesMap : EntityTypeConfiguration<TAB_RotinasAutomaticasGiverNaturezasOperacoes>
    {
        public TAB_RotinasAutomaticasGiverNaturezasOperacoesMap()
        {
            this.ToTable("TAB_RotinasAutomaticasGiverNaturezasOperacoes");
            this.HasKey(s => s.Cod);
        }
    }
    class TAB_RotinasAutomaticasGiverMap : EntityTypeConfiguration<TAB_RotinasAutomaticasGiver>
    {
        public TAB_RotinasAutomaticasGiverMap()
        {
            this.ToTable("TAB_RotinasAutomaticasGiver");
            this.HasKey(s => s.Cod);
            // The relationship is optional: CodRotinasAutomaticasGiver may be null, so a natureza
            // row can exist without a Giver parent.
            HasMany(e => e.TAB_RotinasAutomaticasGiverNaturezasOperacoes).WithOptional(e => e.TAB_RotinasAutomaticasGiver).HasForeignKey(e => e.CodRotinasAutomaticasGiver).WillCascadeOnDelete(false);
        }
    }
    /// <summary>
    /// Bottom level of the Botrix chain, with its required link to the data set declared in the
    /// data set map.
    /// </summary>
    class TAB_RotinasAutomaticasBotrixConjuntoDadosExpressaoMap : EntityTypeConfiguration<TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao>
    {
        public TAB_RotinasAutomaticasBotrixConjuntoDadosExpressaoMap()
        {
            this.ToTable("TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao");
            this.HasKey(s => s.Cod);
        }
    }
    class TAB_RotinasAutomaticasBotrixConjuntoDadosMap : EntityTypeConfiguration<TAB_RotinasAutomaticasBotrixConjuntoDados>
    {
        public TAB_RotinasAutomaticasBotrixConjuntoDadosMap()
        {
            this.ToTable("TAB_RotinasAutomaticasBotrixConjuntoDados");
            this.HasKey(s => s.Cod);

            // WithRequired makes CodRotinasAutomaticasBotrixConjuntoDados non-nullable, so every
            // expression must belong to a data set.
            HasMany(e => e.TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao).WithRequired(e => e.TAB_RotinasAutomaticasBotrixConjuntoDados).HasForeignKey(e => e.CodRotinasAutomaticasBotrixConjuntoDados).WillCascadeOnDelete(false);
        }
    }
    /// <summary>
    /// Top of the Botrix chain; its map declares the link down to the data sets.
    /// </summary>
    class TAB_RotinasAutomaticasBotrixMap : EntityTypeConfiguration<TAB_RotinasAutomaticasBotrix>
    {
        public TAB_RotinasAutomaticasBotrixMap()
        {
            this.ToTable("TAB_RotinasAutomaticasBotrix");
            this.HasKey(s => s.Cod);
            // Each data set must point at a Botrix routine through CodRotinasAutomaticasBotrix,
            // and deleting the routine doesn't cascade to them.
            HasMany(e => e.TAB_RotinasAutomaticasBotrixConjuntoDados).WithRequired(e => e.TAB_RotinasAutomaticasBotrix).HasForeignKey(e => e.CodRotinasAutomaticasBotrix).WillCascadeOnDelete(false);
        }
    }
    /// <summary>
    /// Parent of two child tables, both linked here.
    /// </summary>
    class TAB_RotinasAutomaticasCancelamentoDocumentosMap : EntityTypeConfiguration<TAB_RotinasAutomaticasCancelamentoDocumentos>
    {
        public TAB_RotinasAutomaticasCancelamentoDocumentosMap()
        {
            this.ToTable("TAB_RotinasAutomaticasCancelamentoDocumentos");
            this.HasKey(s => s.Cod);
            // Both child tables use a foreign key named
            // CodRotinasAutomaticasCancelamentoDocumentos, each on its own table, and both links
            // are required.
            this.HasMany(e => e.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas).WithRequired(e => e.TAB_RotinasAutomaticasCancelamentoDocumentos).HasForeignKey(e => e.CodRotinasAutomaticasCancelamentoDocumentos).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus).WithRequired(e => e.TAB_RotinasAutomaticasCancelamentoDocumentos).HasForeignKey(e => e.CodRotinasAutomaticasCancelamentoDocumentos).WillCascadeOnDelete(false);
        }
    }
    /// <summary>
    /// Table and key only; the required link to the cancellation parent is configured in the
    /// parent's map.
    /// </summary>
    class TAB_RotinasAutomaticasCancelamentoDocumentosEmpresasMap : EntityTypeConfiguration<TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas>
    {
        public TAB_RotinasAutomaticasCancelamentoDocumentosEmpresasMap()
        {
            this.ToTable("TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas");
            this.HasKey(s => s.Cod);
        }
    }
    /// <summary>
    /// Table and key only, with its parent link configured above like the Empresas child.
    /// </summary>
    class TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatusMap : EntityTypeConfiguration<TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus>
    {
        public TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatusMap()
        {
            this.ToTable("TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus");
            this.HasKey(s => s.Cod);
        }
    }
    /// <summary>
    /// Standalone mapping with no relationships configured here.
    /// </summary>
    class TAB_RotinasAutomaticasRotinasSQLMap : EntityTypeConfiguration<TAB_RotinasAutomaticasRotinasSQL>
    {
        public TAB_RotinasAutomaticasRotinasSQLMap()
        {
            this.ToTable("TAB_RotinasAutomaticasRotinasSQL");
            this.HasKey(s => s.Cod);
        }
    }
    /// <summary>
    /// Standalone mapping with no relationships configured here.
    /// </summary>
    class TAB_RotinasAutomaticasEnvioEmailMap : EntityTypeConfiguration<TAB_RotinasAutomaticasEnvioEmail>
    {
        public TAB_RotinasAutomaticasEnvioEmailMap()
        {
            this.ToTable("TAB_RotinasAutomaticasEnvioEmail");
            this.HasKey(s => s.Cod);
        }
    }
}
