/*
 * Maps the recipe record and its Entity Framework configuration. The entity holds the dosage
 * figures, application texts and three optional links to culture, product and product-dosage
 * records. The map class sets Cod as the key and fixes the precision of the two decimal columns.
 */
using System.ComponentModel.DataAnnotations;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_Receita
    {
        public TAB_Receita()
        {
        }

        public int Cod { get; set; }
        public string Bico { get; set; }
        public bool? Ativo { get; set; }
        public decimal? ConversorDose { get; set; }
        public string ComplementoDosagem { get; set; }
        public string Concentracao { get; set; }
        public string Descricao { get; set; }
        public string Diagnostico { get; set; }
        public decimal? Dosagem { get; set; }
        public string Epoca { get; set; }
        public string Fitoxidade { get; set; }
        public string Formulacao { get; set; }
        public string IntervaloSeguranca { get; set; }
        public int? CodCulturas { get; set; }
        public string ModalidadeAplicacao { get; set; }
        public string OBS1 { get; set; }
        public string OBS2{ get; set; }
        public string OBS3 { get; set; }
        public string Observacoes { get; set; }
        public string Orientacao { get; set; }
        public int? CodProdutos { get; set; }
        public string Toxidade { get; set; }
        public string Vazao { get; set; }
        public int? CodProdutosDosagem { get; set; }

        /// <summary>
        /// The navigation properties are virtual so Entity Framework can override them in its
        /// proxies and load the related rows on demand.
        /// </summary>
        public virtual TAB_Culturas TAB_Culturas { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }
        public virtual TAB_ProdutosDosagens TAB_ProdutosDosagens { get; set; }
    }

    /// <summary>
    /// Gives the key and decimal precision for TAB_Receita; everything else falls to Entity
    /// Framework conventions.
    /// </summary>
    internal class TAB_ReceitaMap : EntityTypeConfiguration<TAB_Receita>
    {
        public TAB_ReceitaMap()
        {
            // Primary Key
            this.HasKey(t => t.Cod);

            //Propriedades
            Property(p => p.ConversorDose).HasPrecision(19, 4);
            // Precision 19 with scale 4 allows 19 digits, four of them after the point, so at most
            // 15 digits before it (for example 123456789012345.6789); a value like 1.23456 does
            // not fit the four-place scale.
            Property(p => p.Dosagem).HasPrecision(19, 4);
        }
    }
}
