/*
 * Entity Framework mapping that binds TAB_FinanceiroTitulosRenegociacaoTitulos to its table with
 * Cod as key and sets the column type of the renegotiated amount.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroTitulosRenegociacaoTitulosMap : EntityTypeConfiguration<TAB_FinanceiroTitulosRenegociacaoTitulos>
    {
        public TAB_FinanceiroTitulosRenegociacaoTitulosMap()
        {
            ToTable("TAB_FinanceiroTitulosRenegociacaoTitulos");
            HasKey(s => s.Cod);
            // Valor is stored as SQL Server money (19,4), keeping four decimal places.
            Property(e => e.Valor).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}
