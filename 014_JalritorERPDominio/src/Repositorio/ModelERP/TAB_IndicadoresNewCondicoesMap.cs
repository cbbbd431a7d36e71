/*
 * Maps TAB_IndicadoresNewCondicoes to its table with key Cod; its required link to
 * TAB_IndicadoresNew is configured in TAB_IndicadoresNewMap.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{ 
	internal class TAB_IndicadoresNewCondicoesMap : EntityTypeConfiguration<TAB_IndicadoresNewCondicoes>
	{
		public TAB_IndicadoresNewCondicoesMap()
		{
			this.ToTable("TAB_IndicadoresNewCondicoes"); 
			this.HasKey(s => s.Cod);			
		}		
	} 	
 } 
