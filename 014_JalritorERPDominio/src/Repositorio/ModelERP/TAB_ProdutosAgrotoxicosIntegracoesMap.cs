/*
 * Maps TAB_ProdutosAgrotoxicosIntegracoes to its own table and makes Cod its primary key, with no
 * other column or relationship settings.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosAgrotoxicosIntegracoesMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_ProdutosAgrotoxicosIntegracoes>
	{
		public TAB_ProdutosAgrotoxicosIntegracoesMap()
		{
			// Table & Column Mappings
			ToTable("TAB_ProdutosAgrotoxicosIntegracoes");
			HasKey(s => s.Cod);
		}
	}
}
