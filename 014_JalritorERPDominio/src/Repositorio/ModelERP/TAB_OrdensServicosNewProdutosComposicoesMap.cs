/*
 * Maps TAB_OrdensServicosNewProdutosComposicoes to its table, keyed on Cod, and fixes the decimal
 * precision of its quantity, size and value columns.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_OrdensServicosNewProdutosComposicoesMap

    internal class TAB_OrdensServicosNewProdutosComposicoesMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_OrdensServicosNewProdutosComposicoes>
    {
        public TAB_OrdensServicosNewProdutosComposicoesMap()
        {
            // Primary Key
            this.ToTable("TAB_OrdensServicosNewProdutosComposicoes");
            this.HasKey(s => s.Cod);
            

            
            // Scale 5 keeps five decimals and leaves eleven whole digits, so a quantity such as
            // 0.00125 fits.
            this.Property(e => e.Quantidade).HasPrecision(16, 5);

            // Precision 13 with scale 2 allows up to 99,999,999,999.99; Tamanho2 uses the same
            // limits.
            this.Property(e => e.Tamanho1).HasPrecision(13, 2);

            this.Property(e => e.Tamanho2).HasPrecision(13, 2);

            // The unit value keeps four decimals, while the total below keeps two.
            this.Property(e => e.ValorUnitario).HasPrecision(13, 4);

            this.Property(e => e.ValorTotal).HasPrecision(13, 2);


        }
    }

    #endregion

}
