/*
 * Maps TAB_SIGEPConfiguracoes to the table of the same name with Cod as primary key; nothing else
 * is configured.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_SIGEPConfiguracoesMap : EntityTypeConfiguration<TAB_SIGEPConfiguracoes>
    {
        public TAB_SIGEPConfiguracoesMap()
        {
            ToTable("TAB_SIGEPConfiguracoes");
            HasKey(s => s.Cod);
        }
    }
}
