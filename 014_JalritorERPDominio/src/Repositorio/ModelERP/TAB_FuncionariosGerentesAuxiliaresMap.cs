/*
 * Maps TAB_FuncionariosGerentesAuxiliares to its own table and makes Cod its primary key, with no
 * further column or relationship settings.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FuncionariosGerentesAuxiliaresMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_FuncionariosGerentesAuxiliares>
	{
		public TAB_FuncionariosGerentesAuxiliaresMap()
		{
			// Table & Column Mappings
			ToTable("TAB_FuncionariosGerentesAuxiliares");
			HasKey(s => s.Cod);
		}
	}
}
