/*
 * Entity Framework mapping for TAB_ContabilidadeDreItens that sets its table and Cod key and
 * limits three string columns.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ContabilidadeDreItensMap : EntityTypeConfiguration<TAB_ContabilidadeDreItens>
    {
        public TAB_ContabilidadeDreItensMap()
        {
            ToTable("TAB_ContabilidadeDreItens");
            HasKey(s => s.Cod);

            // CodAGL and NivelAGL accept up to 10 characters, and IndVL accepts up to 2. Widening
            // any of them changes the column definition.
            this.Property(e => e.CodAGL).HasMaxLength(10);
            this.Property(e => e.NivelAGL).HasMaxLength(10);
            this.Property(e => e.IndVL).HasMaxLength(2);
        }
    }
}
