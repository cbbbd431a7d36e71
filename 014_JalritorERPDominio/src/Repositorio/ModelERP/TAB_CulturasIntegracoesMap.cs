/*
 * Maps the TAB_CulturasIntegracoes entity to the table of the same name and makes Cod its key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_CulturasIntegracoesMap : EntityTypeConfiguration<TAB_CulturasIntegracoes>
    {
        public TAB_CulturasIntegracoesMap()
        {
            ToTable("TAB_CulturasIntegracoes");

            HasKey(s => s.Cod);
        }
    }
}
