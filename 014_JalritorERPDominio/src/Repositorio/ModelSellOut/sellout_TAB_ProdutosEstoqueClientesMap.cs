/*
 * Entity Framework mapping that stores the client stock entity in the sellout schema's
 * TAB_ProdutosEstoqueClientes table, with Cod as its key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelSellOut
{
    internal class sellout_TAB_ProdutosEstoqueClientesMap : EntityTypeConfiguration<sellout_TAB_ProdutosEstoqueClientes>
    {
        public sellout_TAB_ProdutosEstoqueClientesMap()
        {
            this.ToTable("TAB_ProdutosEstoqueClientes", "sellout");
            this.HasKey(s => s.Cod);
            // Quantidade uses the SQL money column type, which has four decimal places, so the
            // precision is set to 19,4.
            this.Property(s => s.Quantidade).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}
