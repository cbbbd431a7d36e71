/*
 * Maps TAB_Motivos, with Cod as the key, as the parent of eight dependent sets, six of which link
 * through a column named CodMotivoCancelamento. Cascade delete is off for every link. A
 * TAB_Motivos row that any dependent row references therefore cannot be deleted until those rows
 * are cleared or removed.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_MotivosMap : EntityTypeConfiguration<TAB_Motivos>
    {
        public TAB_MotivosMap()
        {
            ToTable("TAB_Motivos");
            HasKey(s => s.Cod);

            // TAB_Contratos links through CodMotivosCancelamento, with a plural Motivos, unlike
            // the CodMotivoCancelamento column used by the later sets.
            HasMany(e => e.TAB_Contratos)
                .WithOptional(e => e.TAB_Motivos)
                .HasForeignKey(e => e.CodMotivosCancelamento)
                .WillCascadeOnDelete(false);

            // TAB_ContratosManutencoes and TAB_PreVenda are the only two required links. Their
            // foreign keys are non-nullable, so each of their rows must point at a TAB_Motivos
            // row.
            HasMany(e => e.TAB_ContratosManutencoes)
                .WithRequired(e => e.TAB_Motivos)
                .HasForeignKey(e => e.CodMotivos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_PreVenda)
                .WithRequired(e => e.TAB_Motivos)
                .HasForeignKey(e => e.CodMotivoCancelamento)
                .WillCascadeOnDelete(false);

            // This link and the four after it are optional, so these rows may carry a null foreign
            // key.
            HasMany(e => e.TAB_RotinasAutomaticasCancelamentoDocumentos)
                .WithOptional(e => e.TAB_Motivos)
                .HasForeignKey(e => e.CodMotivoCancelamento)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_Notas)
                .WithOptional(e => e.TAB_Motivos)
                .HasForeignKey(e => e.CodMotivoCancelamento)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ConhecimentosTransporte)
                .WithOptional(e => e.TAB_Motivos)
                .HasForeignKey(e => e.CodMotivoCancelamento)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ConhecimentosTransporteOS)
                .WithOptional(e => e.TAB_Motivos)
                .HasForeignKey(e => e.CodMotivoCancelamento)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_MDFe)
                .WithOptional(e => e.TAB_Motivos)
                .HasForeignKey(e => e.CodMotivoCancelamento)
                .WillCascadeOnDelete(false);
        }
    }
}
