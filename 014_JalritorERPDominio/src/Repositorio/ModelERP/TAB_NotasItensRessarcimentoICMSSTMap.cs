/*
 * Maps TAB_NotasItensRessarcimentoICMSST to its table, keyed on Cod, and sets how Quantidade is
 * stored.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_NotasItensRessarcimentoICMSSTMap

    internal class TAB_NotasItensRessarcimentoICMSSTMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_NotasItensRessarcimentoICMSST>
    {
        public TAB_NotasItensRessarcimentoICMSSTMap()
        {
            // Primary Key
            this.ToTable("TAB_NotasItensRessarcimentoICMSST");
            this.HasKey(s => s.Cod);
            

            
            // Precision 12 with scale 4 leaves eight whole digits, so the largest storable
            // quantity is 99,999,999.9999.
            this.Property(e => e.Quantidade).HasPrecision(12, 4);


        }
    }

    #endregion

}
