/*
 * Maps TAB_RegrasICMSClientes to the table of the same name and identifies each row by Cod.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_RegrasICMSClientesMap : EntityTypeConfiguration<TAB_RegrasICMSClientes>
    {
        public TAB_RegrasICMSClientesMap()
        {
            this.ToTable("TAB_RegrasICMSClientes");
            this.HasKey(s => s.Cod);
        }
    }
}
