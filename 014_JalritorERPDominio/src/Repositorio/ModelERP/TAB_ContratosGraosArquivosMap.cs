/*
 * Configures the Entity Framework mapping for TAB_ContratosGraosArquivos, binding it to the table
 * of that name with Cod as the primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ContratosGraosArquivosMap : EntityTypeConfiguration<TAB_ContratosGraosArquivos>
    {
        public TAB_ContratosGraosArquivosMap()
        {
            ToTable("TAB_ContratosGraosArquivos");

            HasKey(s => s.Cod);
        }
    }
}
