/*
 * Sets Cod as key and decimal precision for the points fields of TAB_ClientesPontosFidelidade.
 * With no ToTable call, the table name follows the context's conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ClientesPontosFidelidadeMap : EntityTypeConfiguration<TAB_ClientesPontosFidelidade>
    {
        public TAB_ClientesPontosFidelidadeMap()
        {
            this.HasKey(s => s.Cod);
            // 19, 4 allows up to 15 integer digits and 4 decimal places.
            this.Property(s => s.Pontos).HasPrecision(19, 4);
            this.Property(s => s.PontosRetirados).HasPrecision(19, 4);
        }
    }
}
