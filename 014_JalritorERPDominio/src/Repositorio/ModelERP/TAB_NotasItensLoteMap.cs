/*
 * Maps TAB_NotasItensLote to its table for Entity Framework, keyed on Cod. Its three quantity
 * values are stored as SQL Server money columns.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_NotasItensLoteMap

    internal class TAB_NotasItensLoteMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_NotasItensLote>
    {
        public TAB_NotasItensLoteMap()
        {
            // Primary Key
            this.ToTable("TAB_NotasItensLote");
            this.HasKey(s => s.Cod);
            

            
            // money always keeps four decimal places, which matches scale 4, so a quantity of 2.5
            // is stored as 2.5000.
            this.Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");

            this.Property(e => e.QuantidadeImportar).HasPrecision(19, 4).HasColumnType("money");

            this.Property(e => e.QuantidadeImportarSaldo).HasPrecision(19, 4).HasColumnType("money");


        }
    }

    #endregion

}
