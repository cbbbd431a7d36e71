/*
 * Entity Framework mapping that binds TAB_ContabilidadeDreContas to the same-named table with Cod
 * as primary key, using conventions for everything else.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ContabilidadeDreContasMap : EntityTypeConfiguration<TAB_ContabilidadeDreContas>
    {
        public TAB_ContabilidadeDreContasMap()
        {
            ToTable("TAB_ContabilidadeDreContas");
            HasKey(s => s.Cod);
        }
    }
}
