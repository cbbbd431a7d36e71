/*
 * Entity Framework mapping for the weight-range discount table, keyed on Cod, with all three
 * numeric columns set to decimal(15,2).
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_DescontosImpurezasFaixaPesosMap : EntityTypeConfiguration<TAB_DescontosImpurezasFaixaPesos>
    {
        public TAB_DescontosImpurezasFaixaPesosMap()
        {

            //Nome da tabela
            this.ToTable("TAB_DescontosImpurezasFaixaPesos");

            //Chave primária.
            this.HasKey(t => t.Cod);
            // Precision 15, scale 2 leaves 13 integer digits, e.g. 1500.25.
            this.Property(t => t.PesoInicial)
                .HasPrecision(15, 2);
            this.Property(t => t.PesoFinal)
                .HasPrecision(15, 2);
            this.Property(t => t.PercentualDesconto)
                .HasPrecision(15, 2);
        }
    }
}
