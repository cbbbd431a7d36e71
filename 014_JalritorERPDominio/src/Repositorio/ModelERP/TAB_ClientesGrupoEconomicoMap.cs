/*
 * Maps TAB_ClientesGrupoEconomico with a composite key, so each pair of client and group can
 * appear only once.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{    
    internal class TAB_ClientesGrupoEconomicoMap : EntityTypeConfiguration<TAB_ClientesGrupoEconomico>
    {
        public TAB_ClientesGrupoEconomicoMap()
        {
            this.ToTable("TAB_ClientesGrupoEconomico");
            // Key order is CodClientes first, then CodClientesGrupoEconomico, and calls to Find
            // must pass the values in this order.
            this.HasKey(s => new { s.CodClientes, s.CodClientesGrupoEconomico});
            // The column is decimal(15,2), which allows 13 digits before the point and 2 after.
            this.Property(s => s.ValorLimiteCredito).HasPrecision(15, 2);

        }
    }
}
