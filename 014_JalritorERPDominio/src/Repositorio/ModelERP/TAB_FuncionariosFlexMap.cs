/*
 * Maps TAB_FuncionariosFlex to the table of the same name, with Cod as the primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations.Schema;

    internal class TAB_FuncionariosFlexMap : EntityTypeConfiguration<TAB_FuncionariosFlex>
    {
        public TAB_FuncionariosFlexMap()
        {
            this.ToTable("TAB_FuncionariosFlex");
            this.HasKey(s => s.Cod);

            // Valor uses the money column type, so a value keeps four decimal places, e.g.
            // 12.3456.
            this.Property(e => e.Valor).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}
