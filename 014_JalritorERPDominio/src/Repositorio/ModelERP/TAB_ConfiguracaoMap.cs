/*
 * Maps TAB_Configuracao to its same-named table with Cod as primary key and configures nothing
 * else.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{ 
	internal class TAB_ConfiguracaoMap : EntityTypeConfiguration<TAB_Configuracao>
	{
		public TAB_ConfiguracaoMap()
		{
			this.ToTable("TAB_Configuracao"); 
			this.HasKey(s => s.Cod);			
		}		
	} 	
 } 
