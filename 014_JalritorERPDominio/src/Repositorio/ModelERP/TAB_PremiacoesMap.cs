/*
 * Maps TAB_Premiacoes to its table, keyed on Cod, and limits ValorPremiacao to two decimals.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_PremiacoesMap

    internal class TAB_PremiacoesMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_Premiacoes>
    {
        public TAB_PremiacoesMap()
        {
            // Primary Key
            this.ToTable("TAB_Premiacoes");
            this.HasKey(s => s.Cod);
            

            
            // Precision 15 with scale 2 gives thirteen whole digits.
            this.Property(s => s.ValorPremiacao).HasPrecision(15, 2);


        }
    }

    #endregion

}
