/*
 * Maps TAB_NotasFormasPagamento for Entity Framework 6 with its table name, its Cod key and the
 * precision of Valor.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_NotasFormasPagamentoMap : EntityTypeConfiguration<TAB_NotasFormasPagamento>
    {
        public TAB_NotasFormasPagamentoMap()
        {
            this.ToTable("TAB_NotasFormasPagamento");
            this.HasKey(s => s.Cod);

            // No column type is given, so on SQL Server this becomes decimal(19,4). For example,
            // 150.1234 fits exactly, but a fifth decimal place does not.
            this.Property(x => x.Valor)
                .HasPrecision(19, 4);
        }
    }
}
