/*
 * Maps the trajetos rows of a technical visit to rastreabilidade.TAB_VisitasTecnicasTrajetos,
 * stores Latitude and Longitude as decimal(9,6) and keys rows by Cod.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
    public class rastreabilidade_TAB_VisitasTecnicasTrajetoMap : EntityTypeConfiguration<rastreabilidade_TAB_VisitasTecnicasTrajetos>
    {
        public rastreabilidade_TAB_VisitasTecnicasTrajetoMap()
        {
            this.ToTable("TAB_VisitasTecnicasTrajetos", "rastreabilidade");
            // HasColumnType sets the base type and HasPrecision supplies 9,6, giving six decimal
            // places as for the image coordinates. The order of these calls within the constructor
            // does not matter.
            this
          .Property(e => e.Latitude)
          .HasPrecision(9, 6)
          .HasColumnType("decimal");
            this
          .Property(e => e.Longitude)
          .HasPrecision(9, 6)
          .HasColumnType("decimal");
            this.HasKey(s => s.Cod);
        }
    }
}
