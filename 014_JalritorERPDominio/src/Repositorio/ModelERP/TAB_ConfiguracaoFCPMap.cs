/*
 * Entity Framework mapping for TAB_ConfiguracaoFCP that sets its table and Cod key. It also fixes
 * the database column type of the FCP rate.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ConfiguracaoFCPMap : EntityTypeConfiguration<TAB_ConfiguracaoFCP>
    {
        public TAB_ConfiguracaoFCPMap()
        {
            ToTable("TAB_ConfiguracaoFCP");
            HasKey(s => s.Cod);

            // AliquotaFCP is stored as SQL Server money (precision 19, scale 4), so at most four
            // decimal places survive a round trip.
            this.Property(e => e.AliquotaFCP).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}
