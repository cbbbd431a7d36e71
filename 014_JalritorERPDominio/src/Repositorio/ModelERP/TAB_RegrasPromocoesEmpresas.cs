/*
 * Entity Framework 6 entity that links a promotion rule to a company, with both keys nullable, and
 * a nested map that sets the table and the key.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Spatial;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_RegrasPromocoesEmpresas
	{
		[DatabaseGenerated(DatabaseGeneratedOption.Identity)]
		public int Cod { get; set; } // Cod (Primary key)
		public int? CodEmpresas { get; set; } // CodEmpresas
		public int? CodRegrasPromocoes { get; set; } // CodRegrasPromocoes
		// Foreign keys
		public virtual TAB_Empresas TAB_Empresas { get; set; } // FK_TAB_RegrasPromocoesEmpresas_TAB_Empresas
		public virtual TAB_RegrasPromocoes TAB_RegrasPromocoes { get; set; } // FK_TAB_RegrasPromocoesEmpresas_TAB_RegrasPromoçoes
		
		/// <summary>
		/// HasKey is needed because Cod does not match Entity Framework's key naming convention,
		/// while the database-generated identity comes from the annotation on Cod.
		/// </summary>
		internal class TAB_RegrasPromocoesEmpresasMap : EntityTypeConfiguration<TAB_RegrasPromocoesEmpresas>
		{
			public TAB_RegrasPromocoesEmpresasMap()
			{
				ToTable(@"TAB_RegrasPromocoesEmpresas");
				HasKey(s => s.Cod);
			}
		}
    }
}
