/*
 * Maps TAB_ConfiguradorGeralNCMFundoReformaRS to its table, keyed by Cod, and bounds the length of
 * the NCM text.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ConfiguradorGeralNCMFundoReformaRSMap : EntityTypeConfiguration<TAB_ConfiguradorGeralNCMFundoReformaRS>
    {
        public TAB_ConfiguradorGeralNCMFundoReformaRSMap()
        {
            // table / schema mapping            
            this.ToTable("TAB_ConfiguradorGeralNCMFundoReformaRS");
            this.HasKey(s => s.Cod);
            // The NCM column holds at most 8 characters.
            this.Property(s => s.NCM).HasMaxLength(8);
        }
    }
}
