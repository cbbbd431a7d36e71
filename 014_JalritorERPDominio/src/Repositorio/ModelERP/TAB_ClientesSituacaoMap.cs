/*
 * Maps the TAB_ClientesSituacao entity to its table with key Cod and links it to two dependent
 * collections through CodClientesSituacao, without cascading deletes.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{ 
	internal class TAB_ClientesSituacaoMap : EntityTypeConfiguration<TAB_ClientesSituacao>
	{
		public TAB_ClientesSituacaoMap()
		{
			this.ToTable("TAB_ClientesSituacao"); 
			this.HasKey(s => s.Cod);			
			
			// Relacionamentos
			this.HasMany(e => e.TAB_Clientes).WithOptional(e => e.TAB_ClientesSituacao).HasForeignKey(e => e.CodClientesSituacao).WillCascadeOnDelete(false);
			// Unlike the optional client link above, this side is required, so each row here must
			// reference a situation.
			this.HasMany(e => e.TAB_RegrasAtribuicaoTabelasPrecoSituacao).WithRequired(e => e.TAB_ClientesSituacao).HasForeignKey(e => e.CodClientesSituacao).WillCascadeOnDelete(false); 
		}		
	} 	
 } 
