/*
 * Maps the M220/M620 adjustment entity to its table, keyed on Cod, with the same column limits as
 * the M110/M510 mapping.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_EFDContribuicoesM220M620Map : EntityTypeConfiguration<TAB_EFDContribuicoesM220M620>
    {
        public TAB_EFDContribuicoesM220M620Map() : base()
        {

            ToTable("TAB_EFDContribuicoesM220M620");
            HasKey(s => s.Cod);

            Property(s => s.Valor).HasPrecision(15, 2).HasColumnType("money");
            
            // These length limits match the M110/M510 mapping, so an adjustment copied between
            // them fits both.
            Property(s => s.NumeroDocumento).HasMaxLength(20);

            Property(s => s.DescricaoAjuste).HasMaxLength(50);

            Property(s => s.CodigoAjuste).HasMaxLength(2);
        }

    }


}
