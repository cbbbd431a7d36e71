/*
 * Maps TAB_ProdutosFormacaoPrecos to its table keyed by Cod and gives the five price-formation
 * rates the same decimal shape.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosFormacaoPrecosMap : EntityTypeConfiguration<TAB_ProdutosFormacaoPrecos>
    {
        public TAB_ProdutosFormacaoPrecosMap()
        {
            ToTable("TAB_ProdutosFormacaoPrecos");
            HasKey(s => s.Cod);
            // Precision 5,2 allows three digits before the point and two after, so 18.00 fits and
            // the maximum is 999.99.
            Property(e => e.ICMS).HasPrecision(5, 2);
            Property(e => e.PisCofins).HasPrecision(5, 2);
            Property(e => e.Comissao).HasPrecision(5, 2);
            Property(e => e.DespesasAdministrativas).HasPrecision(5, 2);
            Property(e => e.Margem).HasPrecision(5, 2);
        }
    }
}
