/*
 * Maps TAB_RegrasComissoes to its table with Cod as key and sets the storage precision of its
 * three decimal fields.
 */
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_RegrasComissoesMap : EntityTypeConfiguration<TAB_RegrasComissoes>
    {
        public TAB_RegrasComissoesMap()
        {
            ToTable("TAB_RegrasComissoes");
            HasKey(s => s.Cod);
            // With no column type given, HasPrecision(19, 4) maps each field to decimal(19,4): up
            // to 15 digits before the point and 4 after.
            Property(s => s.ValorInicial).HasPrecision(19, 4);
            Property(s => s.ValorFinal).HasPrecision(19, 4);
            Property(s => s.PercentualComissao).HasPrecision(19, 4);
        }
    }
}
