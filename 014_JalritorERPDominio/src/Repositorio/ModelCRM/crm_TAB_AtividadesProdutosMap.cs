/*
 * Maps crm_TAB_AtividadesProdutos to TAB_AtividadesProdutos in schema crm, keyed on Cod, and fixes
 * the decimal precision of its four numeric columns.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesProdutosMap : EntityTypeConfiguration<crm_TAB_AtividadesProdutos>
    {
        public crm_TAB_AtividadesProdutosMap()
        {
            ToTable("TAB_AtividadesProdutos", "crm");
            HasKey(s => s.Cod);

            // HasPrecision(9, 2) gives decimal(9,2): nine digits, two after the point, so the
            // largest magnitude stored is 9999999.99; Valor, Desconto and Total use the same
            // shape.
            Property(e => e.Quantidade)
                .HasPrecision(9, 2);
            Property(e => e.Valor)
                .HasPrecision(9, 2);
            Property(e => e.Desconto)
                .HasPrecision(9, 2);
            Property(e => e.Total)
                .HasPrecision(9, 2);
        }
    }
}
