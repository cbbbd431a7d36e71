/*
 * Maps TAB_ContabilidadePlanoContas to its table keyed on Cod and declares five one-to-many
 * relationships from it, none cascading on delete. Most dependents point back through
 * CodPlanoContas, but TAB_Contabilidade uses ContaNumero.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // TabContabilidadePlanoContas
    internal class TAB_ContabilidadePlanoContasMap : EntityTypeConfiguration<TAB_ContabilidadePlanoContas>
    {
        public TAB_ContabilidadePlanoContasMap()
        {
            this.ToTable("TAB_ContabilidadePlanoContas");
            this.HasKey(s => s.Cod);

            this.HasMany(e => e.TAB_ComexDespesas)
                .WithOptional(e => e.TAB_ContabilidadePlanoContas)
                .HasForeignKey(e => e.CodPlanoContas)
                .WillCascadeOnDelete(false);

            // The foreign key here is ContaNumero, and it is required, so each TAB_Contabilidade
            // row must hold an existing Cod.
            this.HasMany(e => e.TAB_Contabilidade)
                .WithRequired(e => e.TAB_ContabilidadePlanoContas)
                .HasForeignKey(e => e.ContaNumero)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_Contratos)
                .WithOptional(e => e.TAB_ContabilidadePlanoContas)
                .HasForeignKey(e => e.CodPlanoContas)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroBancosCaixa)
                .WithOptional(e => e.TAB_ContabilidadePlanoContas)
                .HasForeignKey(e => e.CodPlanoContas)
                .WillCascadeOnDelete(false);

            // Required like TAB_Contabilidade, so these rows block deletion of the account row
            // they reference, whereas the three optional relationships allow a null
            // CodPlanoContas.
            this.HasMany(e => e.TAB_RotinasAutomaticasLancamentoCte)
                .WithRequired(e => e.TAB_ContabilidadePlanoContas)
                .HasForeignKey(e => e.CodPlanoContas)
                .WillCascadeOnDelete(false);
        }
    }
}
