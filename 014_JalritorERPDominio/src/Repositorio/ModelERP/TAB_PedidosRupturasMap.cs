/*
 * Maps TAB_PedidosRupturas to its table, keyed on Cod. Its quantity, unit value and list price all
 * use decimal precision 19 with scale 4.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_PedidosRupturasMap

    internal class TAB_PedidosRupturasMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_PedidosRupturas>
    {
        public TAB_PedidosRupturasMap()
        {
            // Primary Key
            this.ToTable("TAB_PedidosRupturas");
            this.HasKey(s => s.Cod);
            

            
            // Scale 4 keeps four decimals, leaving fifteen whole digits, so 12.34567 cannot be
            // held exactly.
            this.Property(s => s.Quantidade).HasPrecision(19, 4);

            this.Property(s => s.ValorUnitario).HasPrecision(19, 4);

            this.Property(s => s.PrecoTabela).HasPrecision(19, 4);


        }
    }

    #endregion

}
