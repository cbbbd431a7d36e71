/*
 * Maps product components to their table and fixes the SQL column types of both decimal
 * properties.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosComponentesMap : EntityTypeConfiguration<TAB_ProdutosComponentes>
    {
        public TAB_ProdutosComponentesMap()
        {
            this.ToTable("TAB_ProdutosComponentes");
            this.HasKey(s => s.Cod);
            // Quantities keep ten decimal places as numeric(23,10), while the loss percentage uses
            // the money type with four.
            this.Property(e => e.Quantidade).HasPrecision(23, 10).HasColumnType("numeric");
            this.Property(e => e.PercentualPerda).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}
