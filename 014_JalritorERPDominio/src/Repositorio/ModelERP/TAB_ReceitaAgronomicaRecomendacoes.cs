/*
 * Maps the recommendation lines of an agronomic prescription. Each line names a product, a crop,
 * an area to treat with its unit, a quantity and a diagnosis. The file also holds the mapping of
 * the agrochemical application-type table to the product dosages that reference it.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ReceitaAgronomicaRecomendacoes
    {
        public TAB_ReceitaAgronomicaRecomendacoes()
        {
        }

        /// <summary>
        /// This is the identity key, which the database generates on insert.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public Nullable<int> CodReceitaAgronomica { get; set; }
        public Nullable<int> CodProdutos { get; set; }
        public Nullable<int> CodCulturas { get; set; }
        public decimal AreaTratar { get; set; }
        public decimal Quantidade { get; set; }
        public string UnidadeAreaTratar { get; set; }
        public string Diagnostico { get; set; }

        public virtual TAB_ReceitaAgronomica TAB_ReceitaAgronomica { get; set; }
    }

    class TAB_ReceitaAgronomicaRecomendacoesMap : EntityTypeConfiguration<TAB_ReceitaAgronomicaRecomendacoes>
    {
        public TAB_ReceitaAgronomicaRecomendacoesMap()
        {
            ToTable("TAB_ReceitaAgronomicaRecomendacoes");
            HasKey(s => s.Cod);

            // Quantity and treated area are stored in money columns, so each keeps four decimal
            // places in the database.
            Property(e => e.Quantidade)
                .HasPrecision(20, 4)
                .HasColumnType("money");

            Property(e => e.AreaTratar)
                .HasPrecision(20, 4)
                .HasColumnType("money");
        }
    }

    class TAB_TiposAplicacaoAgrotoxicosMap : EntityTypeConfiguration<TAB_TiposAplicacaoAgrotoxicos>
    {
        public TAB_TiposAplicacaoAgrotoxicosMap()
        {
            ToTable("TAB_TiposAplicacaoAgrotoxicos");
            HasKey(s => s.Cod);

            // A dosage row may have no application type, and deleting a type does not cascade to
            // its dosages.
            this.HasMany(e => e.TAB_ProdutosDosagens)
                .WithOptional(e => e.TAB_TiposAplicacaoAgrotoxicos)
                .HasForeignKey(e => e.CodTiposAplicacaoAgrotoxicos)
                .WillCascadeOnDelete(false);
        }
    }
}
