/*
 * Registers TAB_FinanceiroTitulosCobranca with its own table name and Cod as key. Its required
 * link to TAB_FinanceiroTitulos is declared in that parent's map, not here.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroTitulosCobrancaMap : EntityTypeConfiguration<TAB_FinanceiroTitulosCobranca>
    {
        public TAB_FinanceiroTitulosCobrancaMap()
        {
            this.ToTable("TAB_FinanceiroTitulosCobranca");
            this.HasKey(s => s.Cod);
        }
    }
}
