/*
 * Maps technical visits to rastreabilidade.TAB_VisitasTecnicas and makes each visit the required
 * parent of its trajetos rows, linked by CodVisitasTecnicas.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
    internal class rastreabilidade_TAB_VisitasTecnicasMap : EntityTypeConfiguration<rastreabilidade_TAB_VisitasTecnicas>
    {
        public rastreabilidade_TAB_VisitasTecnicasMap()
        {
            this.ToTable("TAB_VisitasTecnicas", "rastreabilidade");
            this.HasKey(s => s.Cod);
            // With cascade off, a visit that still has trajetos rows cannot be deleted until those
            // rows are removed.
            this.HasMany(e => e.rastreabilidade_TAB_VisitasTecnicasTrajetos)
              .WithRequired(e => e.rastreabilidade_TAB_VisitasTecnicas)
              .HasForeignKey(e => e.CodVisitasTecnicas)
              .WillCascadeOnDelete(false);
        }
    }
}
