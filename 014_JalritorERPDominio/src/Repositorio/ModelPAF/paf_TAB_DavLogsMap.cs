/*
 * Maps paf_TAB_DavLogs to table TAB_DavLogs in schema paf, keyed on Cod, and sets decimal
 * precision for its quantity and value properties.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    internal class paf_TAB_DavLogsMap : EntityTypeConfiguration<paf_TAB_DavLogs>
    {
        public paf_TAB_DavLogsMap()
        {
            // Table
            ToTable("TAB_DavLogs", "paf");

            // Primary Key
            HasKey(k => k.Cod);
            
            // Properties
            Property(e => e.Quantidade).HasPrecision(19, 4);
            // Like Quantidade above, each value maps to decimal(19,4), which holds 15 integer
            // digits and 4 decimals, for example 123.4567.
            Property(e => e.ValorUnitario).HasPrecision(19, 4);
            Property(e => e.ValorDesconto).HasPrecision(19, 4);
            Property(e => e.ValorAcrescimo).HasPrecision(19, 4);
            Property(e => e.ValorTotal).HasPrecision(19, 4);
        }
    }
}
