/*
 * Configures TAB_ClientesInscricoes for Entity Framework: its table, the Cod key, the decimal
 * precision of its coordinates and five one-to-many relations in which this entity is the
 * principal. Cascade delete is turned off on each of them, so removing an inscrição never removes
 * dependent rows by itself.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ClientesInscricoesMap : EntityTypeConfiguration<TAB_ClientesInscricoes>
    {
        public TAB_ClientesInscricoesMap()
        {
            ToTable("TAB_ClientesInscricoes");
            this.HasKey(s => s.Cod);

            // Precision 9, scale 6 leaves three digits before the point, so -123.456789 fits,
            // while a value needing four integer digits does not.
            this.Property(e => e.Latitude).HasPrecision(9, 6).HasColumnType("decimal");
            this.Property(e => e.Longitude).HasPrecision(9, 6).HasColumnType("decimal");

            // Optional relation: CodClientesInscricoes is nullable, and deleting an inscrição does
            // not delete its TAB_ClientesAreas rows.
            this.HasMany(e => e.TAB_ClientesAreas).WithOptional(e => e.TAB_ClientesInscricoes).HasForeignKey(e => e.CodClientesInscricoes).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ClientesLocaisAplicacao).WithOptional(e => e.TAB_ClientesInscricoes).HasForeignKey(e => e.CodClientesInscricoes).WillCascadeOnDelete(false);
            // Required relation: every TAB_ProcessoClassificacaoSementes row must reference an
            // inscrição, so the database rejects deleting an inscrição that still has such rows.
            this.HasMany(e => e.TAB_ProcessoClassificacaoSementes).WithRequired(e => e.TAB_ClientesInscricoes).HasForeignKey(e => e.CodClientesInscricoes).WillCascadeOnDelete(false);
            this.HasMany(e => e.agrotoxico_TAB_ReceitaAgronomica).WithOptional(e => e.TAB_ClientesInscricoes).HasForeignKey(e => e.CodClientesInscricoes).WillCascadeOnDelete(false);
            // Also required, so existing TAB_InscricoesCampos rows block deletion of their
            // inscrição.
            this.HasMany(e => e.rastreabilidade_TAB_InscricoesCampos).WithRequired(e => e.TAB_ClientesInscricoes).HasForeignKey(e => e.CodClientesInscricoes).WillCascadeOnDelete(false);
        }
    }
}
