/*
 * Entity Framework mapping for TAB_ContratosManutencoes that sets its table and Cod key and fixes
 * the precision of the before and after values.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ContratosManutencoesMap : EntityTypeConfiguration<TAB_ContratosManutencoes>
    {
        public TAB_ContratosManutencoesMap()
        {
            ToTable("TAB_ContratosManutencoes");
            HasKey(s => s.Cod);
            // Both values use precision 13 with scale 2: up to 11 integer digits plus two
            // decimals, for example 12345678901.23.
            Property(e => e.ValorAnterior).HasPrecision(13, 2);
            Property(e => e.ValorAtual).HasPrecision(13, 2);
        }
    }
}
