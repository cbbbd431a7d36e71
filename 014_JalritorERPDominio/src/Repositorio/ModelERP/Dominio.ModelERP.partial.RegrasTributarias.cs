/*
 * Maps TAB_RegrasICMSProdutosCategoriaFiscal and TAB_RegrasPisCofinsProdutosCategoriaFiscal to
 * their tables with Entity Framework 6 fluent configuration. Each map sets only the table name and
 * the Cod key; any relationships or column rules for these entities come from EF conventions
 * rather than from this code.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	#region TAB_RegrasICMSProdutosCategoriaFiscal
	internal class TAB_RegrasICMSProdutosCategoriaFiscalMap : EntityTypeConfiguration<TAB_RegrasICMSProdutosCategoriaFiscal>
	{
		public TAB_RegrasICMSProdutosCategoriaFiscalMap()
		{
			ToTable("TAB_RegrasICMSProdutosCategoriaFiscal");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RegrasICMSProdutosCategoriaFiscal
	#region TAB_RegrasPisCofinsProdutosCategoriaFiscal
	internal class TAB_RegrasPisCofinsProdutosCategoriaFiscalMap : EntityTypeConfiguration<TAB_RegrasPisCofinsProdutosCategoriaFiscal>
	{
		public TAB_RegrasPisCofinsProdutosCategoriaFiscalMap()
		{
			ToTable("TAB_RegrasPisCofinsProdutosCategoriaFiscal");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RegrasPisCofinsProdutosCategoriaFiscal
}
