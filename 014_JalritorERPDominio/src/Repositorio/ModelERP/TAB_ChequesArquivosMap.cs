/*
 * Maps the TAB_ChequesArquivos entity to its own table for Entity Framework and makes Cod the
 * primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ChequesArquivosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_ChequesArquivos>
	{
		public TAB_ChequesArquivosMap()
		{
			// Table & Column Mappings
			ToTable("TAB_ChequesArquivos");
			HasKey(s => s.Cod);
		}
	}
}
