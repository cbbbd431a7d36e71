/*
 * Configures TAB_IndicadoresNew with its table, key Cod and two decimal thresholds, plus four
 * child collections joined through CodIndicadoresNew; deleting an indicator does not cascade to
 * any of them.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{ 
	internal class TAB_IndicadoresNewMap : EntityTypeConfiguration<TAB_IndicadoresNew>
	{
		public TAB_IndicadoresNewMap()
		{
			this.ToTable("TAB_IndicadoresNew"); 
			this.HasKey(s => s.Cod);			
			// Precision 12 with scale 2 leaves ten integer digits, so the largest value is
			// 9999999999.99.
			this.Property(e => e.LimiarInferior).HasPrecision(12, 2);
			this.Property(e => e.LimiarSuperior).HasPrecision(12, 2);
			
			// Relacionamentos
			this.HasMany(e => e.TAB_IndicadoresNewCondicoes).WithRequired(e => e.TAB_IndicadoresNew).HasForeignKey(e => e.CodIndicadoresNew).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_IndicadoresNewMetas).WithRequired(e => e.TAB_IndicadoresNew).HasForeignKey(e => e.CodIndicadoresNew).WillCascadeOnDelete(false);
			// Only TAB_IndicadoresNewParametrosConsultaSQL is optional, so its CodIndicadoresNew
			// may be null; the other three children must reference an indicator.
			this.HasMany(e => e.TAB_IndicadoresNewParametrosConsultaSQL).WithOptional(e => e.TAB_IndicadoresNew).HasForeignKey(e => e.CodIndicadoresNew).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_IndicadoresNewUsuarios).WithRequired(e => e.TAB_IndicadoresNew).HasForeignKey(e => e.CodIndicadoresNew).WillCascadeOnDelete(false); 
		}		
	} 	
 } 
