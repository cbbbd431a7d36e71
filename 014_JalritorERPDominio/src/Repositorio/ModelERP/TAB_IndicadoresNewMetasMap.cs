/*
 * Maps TAB_IndicadoresNewMetas with key Cod and stores AgrupamentoValor as decimal(12,2), keeping
 * two decimal places.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{ 
	internal class TAB_IndicadoresNewMetasMap : EntityTypeConfiguration<TAB_IndicadoresNewMetas>
	{
		public TAB_IndicadoresNewMetasMap()
		{
			this.ToTable("TAB_IndicadoresNewMetas"); 
			this.HasKey(s => s.Cod);			
			this.Property(e => e.AgrupamentoValor).HasPrecision(12, 2);
		}		
	} 	
 } 
