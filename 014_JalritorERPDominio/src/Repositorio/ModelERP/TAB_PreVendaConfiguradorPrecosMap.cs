/*
 * Entity Framework 6 configuration that gives TAB_PreVendaConfiguradorPrecos only its Cod key.
 */
#pragma warning disable CS1591

#region Imports

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;


#endregion

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	internal class TAB_PreVendaConfiguradorPrecosMap : EntityTypeConfiguration<TAB_PreVendaConfiguradorPrecos>
	{
		public TAB_PreVendaConfiguradorPrecosMap()
		{
			// With no ToTable call, the table name and all column types come from the context's
			// conventions.
			HasKey(s => s.Cod);
		}
	}
}
