/*
 * Maps the product price-type entity to its table, keyed by Cod, and fixes the storage of its
 * maximum discount percentage. It then declares every one-to-many link from other entities back to
 * a price type. Each link names its navigation pair and foreign key explicitly. Cascade delete is
 * off on all of them, so a price type that any of these rows still references cannot be deleted
 * until those rows are removed or repointed.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	/// <summary>
	/// Entity Type Configuration for <see cref="TAB_ProdutosPrecosTipos"/>.
	/// </summary>
	internal class TAB_ProdutosPrecosTiposMap : EntityTypeConfiguration<TAB_ProdutosPrecosTipos>
	{
		public TAB_ProdutosPrecosTiposMap()
		{
			ToTable("TAB_ProdutosPrecosTipos");
			HasKey(s => s.Cod);
// SQL Server money is fixed at precision 19 and scale 4, so the precision matches the column type;
// for example, 12.5 is stored as 12.5000.
Property(e => e.PercentualDescontoMaximo).HasPrecision(19, 4).HasColumnType("money");
// WithRequired makes the dependent's CodProdutosPrecosTipos non-nullable, and WithOptional makes
// it nullable; changing one to the other changes the column's nullability in the model.
HasMany(e => e.TAB_AurynConfiguracoes).WithRequired(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
HasMany(e => e.TAB_AurynTabelasPrecos).WithRequired(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
HasMany(e => e.TAB_ClientesProdutosPrecos).WithRequired(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
// TAB_ECommerce points here four times. The Preco link is required, while the promotional, cash
// and MercadoLivre price links are optional, and each has its own key column so that EF does not
// merge them.
HasMany(e => e.TAB_ECommerce_Preco).WithRequired(e => e.TAB_ProdutosPrecosTipos_Preco).HasForeignKey(e => e.CodProdutosPrecosTiposPreco).WillCascadeOnDelete(false);
HasMany(e => e.TAB_ECommerce_PrecoPromocao).WithOptional(e => e.TAB_ProdutosPrecosTipos_PrecoPromocao).HasForeignKey(e => e.CodProdutosPrecosTiposPrecoPromocao).WillCascadeOnDelete(false);
HasMany(e => e.TAB_ECommerce_PrecoAVista).WithOptional(e => e.TAB_ProdutosPrecosTipos_PrecoAVista).HasForeignKey(e => e.CodProdutosPrecosTiposPrecoAVista).WillCascadeOnDelete(false);
HasMany(e => e.TAB_ECommerce_PrecoMercadoLivre).WithOptional(e => e.TAB_ProdutosPrecosTipos_PrecoMercadoLivre).HasForeignKey(e => e.CodProdutosPrecosTiposPrecoMercadoLivre).WillCascadeOnDelete(false);
HasMany(e => e.TAB_PedidosConfiguradorCopia).WithOptional(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
HasMany(e => e.TAB_PedidosRupturas).WithOptional(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
HasMany(e => e.TAB_ProdutosFormacaoPrecos).WithRequired(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
HasMany(e => e.TAB_UsuariosProdutosPrecosTipos).WithRequired(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
HasMany(e => e.TAB_ProdutosPrecos).WithRequired(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
HasMany(e => e.TAB_ProdutosPrecosMovimentacoes).WithRequired(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
HasMany(e => e.TAB_ProdutosPrecosTiposEmpresas).WithRequired(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
HasMany(e => e.TAB_SigiConfiguracoes).WithRequired(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
HasMany(e => e.TAB_ConfiguradorCodigoBarrasEtiquetas).WithOptional(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
HasMany(e => e.TAB_ProdutosKitPrecos).WithRequired(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
HasMany(e => e.TAB_ECommerceProdutosPrecosTipos).WithRequired(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
HasMany(e => e.TAB_RegrasPromocoes).WithOptional(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
HasMany(e => e.TAB_ProdutosPrecosRegras).WithOptional(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
// This link uses its own navigation TAB_ProdutosPrecosTiposAtualizar and key
// CodProdutosPrecosTiposAtualizar, so it stays separate from the optional CodProdutosPrecosTipos
// link above.
HasMany(e => e.TAB_ProdutosPrecosRegrasAtualizar).WithRequired(e => e.TAB_ProdutosPrecosTiposAtualizar).HasForeignKey(e => e.CodProdutosPrecosTiposAtualizar).WillCascadeOnDelete(false);
HasMany(e => e.TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos).WithRequired(e => e.TAB_ProdutosPrecosTipos).HasForeignKey(e => e.CodProdutosPrecosTipos).WillCascadeOnDelete(false);
		}
	}
}
