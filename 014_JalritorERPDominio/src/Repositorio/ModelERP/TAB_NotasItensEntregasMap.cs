/*
 * Maps TAB_NotasItensEntregas for Entity Framework 6 by setting its table name, its Cod key and
 * the storage type of QuantidadeEntregue.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_NotasItensEntregasMap : EntityTypeConfiguration<TAB_NotasItensEntregas>
    {
        public TAB_NotasItensEntregasMap()
        {
            this.ToTable("TAB_NotasItensEntregas");
            this.HasKey(s => s.Cod);

            // The quantity is stored as money with four decimals, so 2.5 is kept as 2.5000 and
            // finer fractions are lost.
            this.Property(e => e.QuantidadeEntregue)
                .HasPrecision(19, 4)
                .HasColumnType("money");
        }
    }
}
