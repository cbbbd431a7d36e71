/*
 * Entity Framework mapping that binds TAB_ConfiguradorNumeracoes to the same-named table with Cod
 * as primary key, using conventions for everything else.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ConfiguradorNumeracoesMap : EntityTypeConfiguration<TAB_ConfiguradorNumeracoes>
    {
        public TAB_ConfiguradorNumeracoesMap()
        {
            ToTable("TAB_ConfiguradorNumeracoes");
            HasKey(s => s.Cod);
        }
    }
}
