/*
 * Entity Framework mapping for TAB_ContratosGraosCPRBaixas that sets its table and Cod key and
 * bounds the two reason texts.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ContratosGraosCPRBaixasMap : EntityTypeConfiguration<TAB_ContratosGraosCPRBaixas>
    {
        public TAB_ContratosGraosCPRBaixasMap()
        {
            ToTable("TAB_ContratosGraosCPRBaixas");
            HasKey(s => s.Cod);

            // Motivo and MotivoCancelamento are each capped at 100 characters.
            this.Property(x => x.Motivo).HasMaxLength(100);
            this.Property(x => x.MotivoCancelamento).HasMaxLength(100);
        }
    }
}
