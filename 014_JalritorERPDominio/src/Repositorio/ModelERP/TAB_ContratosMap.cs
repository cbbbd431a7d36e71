/*
 * Maps TAB_Contratos keyed on Cod, sets precision for its value and percentage columns, and
 * declares six dependent collections referring back through CodContratos. Cascade delete is off
 * throughout, and only TAB_Notas may leave CodContratos null, so rows of the other five dependent
 * types must be removed before a TAB_Contratos row can be deleted.
 */
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // TAB_Contratos
    internal class TAB_ContratosMap : EntityTypeConfiguration<TAB_Contratos>
    {
        public TAB_ContratosMap()
        {
            this.ToTable("TAB_Contratos");
            this.HasKey(s => s.Cod);

            // (13, 2) allows up to 99999999999.99 for ValorContrato, ValorFaturamento and
            // ValorRoyalties.
            this.Property(e => e.ValorContrato).HasPrecision(13, 2);
            this.Property(e => e.ValorFaturamento).HasPrecision(13, 2);
            // (5, 2) caps PercentualComissao at 999.99, the same limit as the percentage columns
            // of TAB_ContratosGraosCPR.
            this.Property(e => e.PercentualComissao).HasPrecision(5, 2);
            this.Property(e => e.ValorRoyalties).HasPrecision(13, 2);

            this.HasMany(e => e.TAB_ContratosArquivos)
                .WithRequired(e => e.TAB_Contratos)
                .HasForeignKey(e => e.CodContratos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ContratosDetalhesFaturamentoVenda)
                .WithRequired(e => e.TAB_Contratos)
                .HasForeignKey(e => e.CodContratos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ContratosManutencoes)
                .WithRequired(e => e.TAB_Contratos)
                .HasForeignKey(e => e.CodContratos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ContratosItensAtendidos)
                .WithRequired(e => e.TAB_Contratos)
                .HasForeignKey(e => e.CodContratos)
                .WillCascadeOnDelete(false);

            // The only optional relationship here: CodContratos is nullable on TAB_Notas, so a row
            // there can exist without a TAB_Contratos.
            this.HasMany(e => e.TAB_Notas)
                .WithOptional(e => e.TAB_Contratos)
                .HasForeignKey(e => e.CodContratos)
                .WillCascadeOnDelete(false);

            // Required like the first four, so every crm_TAB_ContratosProdutosCRM row must
            // reference an existing TAB_Contratos and blocks its deletion.
            this.HasMany(e => e.crm_TAB_ContratosProdutosCRM)
                .WithRequired(e => e.TAB_Contratos)
                .HasForeignKey(e => e.CodContratos)
                .WillCascadeOnDelete(false);
        }
    }
}
