/*
 * Maps a diagnosis row for a recipe, with a dosage, its unit, integration codes and descriptions,
 * and an optional link to its TAB_Receita through CodReceita. The map class keys the row on Cod
 * and gives Dosagem precision 19 with scale 4, the same precision as the dosage fields on
 * TAB_Receita.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ReceitaDiagnosticos
    {
        public int Cod { get; set; }
        public decimal? Dosagem { get; set; }
        public int? CodigoIntegracaoSiga { get; set; }
        public int? CodigoIntegracaoSigaAreaTratar { get; set; }
        public int? CodigoIntegracaoSigaDosagem { get; set; }
        public int? CodReceita { get; set; }
        public string DescricaoIntegracaoSigaAreaTratar { get; set; }
        public string DescricaoIntegracaoSigaDosagem { get; set; }
        public string Diagnostico { get; set; }
        public string UnidadeDosagem { get; set; }
        public int? CodUsuarios { get; set; }


        /// <summary>
        /// Virtual so Entity Framework can load the related recipe on demand; it holds no row when
        /// CodReceita is null.
        /// </summary>
        public virtual TAB_Receita TAB_Receita { get; set; }
    }

    internal class TAB_ReceitaDiagnosticosMap : EntityTypeConfiguration<TAB_ReceitaDiagnosticos>
    {
        public TAB_ReceitaDiagnosticosMap()
        {
            // Primary Key
            this.HasKey(t => t.Cod);

            //Propriedades
            Property(p => p.Dosagem).HasPrecision(19, 4);
        }
    }
}
