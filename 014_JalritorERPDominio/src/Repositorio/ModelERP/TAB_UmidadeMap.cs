/*
 * Maps the TAB_Umidade entity to its table for Entity Framework, with Cod as the key, and sets its
 * three decimal properties to the SQL Server money type.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UmidadeMap : EntityTypeConfiguration<TAB_Umidade>
    {
        public TAB_UmidadeMap()
        {
            ToTable("TAB_Umidade");

            HasKey(s => s.Cod);

            // money is a 19-digit type with 4 digits after the point; without these calls EF would
            // use its default decimal(18,2), which keeps only 2.
            Property(s => s.PercentualInicial).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.PercentualFinal).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.ValorTaxaRecebimentoSC).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}
