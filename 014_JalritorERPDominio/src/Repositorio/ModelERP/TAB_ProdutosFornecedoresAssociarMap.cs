/*
 * Maps TAB_ProdutosFornecedoresAssociar to its table keyed by Cod, storing Divisor and
 * Multiplicador as decimal(19,4).
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosFornecedoresAssociarMap : EntityTypeConfiguration<TAB_ProdutosFornecedoresAssociar>
    {
        public TAB_ProdutosFornecedoresAssociarMap()
        {
            ToTable("TAB_ProdutosFornecedoresAssociar");
            // decimal(19,4) allows 15 integer digits and 4 decimals, so a factor like 0.0833 is
            // held exactly.
            Property(x => x.Divisor).HasPrecision(19, 4);
            Property(x => x.Multiplicador).HasPrecision(19, 4);
            HasKey(s => new { s.Cod });
        }
    }
}
