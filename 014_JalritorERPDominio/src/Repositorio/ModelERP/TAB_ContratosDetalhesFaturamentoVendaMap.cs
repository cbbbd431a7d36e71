/*
 * Entity Framework mapping for TAB_ContratosDetalhesFaturamentoVenda: table name, Cod as key, and
 * explicit column types for Valor and Data.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ContratosDetalhesFaturamentoVendaMap : EntityTypeConfiguration<TAB_ContratosDetalhesFaturamentoVenda>
    {
        public TAB_ContratosDetalhesFaturamentoVendaMap()
        {

            //Nome da tabela
            this.ToTable("TAB_ContratosDetalhesFaturamentoVenda");

            //Chave primária.
            this.HasKey(s => s.Cod);
            // Precision 13, scale 2 allows 11 integer digits, e.g. 12345.67.
            this.Property(e => e.Valor)
               .HasPrecision(13, 2);

            this.Property(e => e.Data)
               .HasColumnType("Date");
        }
    }
}
