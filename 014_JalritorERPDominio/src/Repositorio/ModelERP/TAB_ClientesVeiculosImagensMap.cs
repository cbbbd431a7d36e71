/*
 * Maps the TAB_ClientesVeiculosImagens entity to the table of the same name, using Cod as the
 * primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ClientesVeiculosImagensMap : EntityTypeConfiguration<TAB_ClientesVeiculosImagens>
    {
        public TAB_ClientesVeiculosImagensMap()
        {
            ToTable("TAB_ClientesVeiculosImagens");
            this.HasKey(s => s.Cod);
        }
    }
}
