/*
 * Maps TAB_ECommerceProdutosDisponivel to the table of the same name with Cod as its primary key.
 * No relationships or column facets are configured for it here.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ECommerceProdutosDisponivelMap : EntityTypeConfiguration<TAB_ECommerceProdutosDisponivel>
    {
        public TAB_ECommerceProdutosDisponivelMap()
        {
            ToTable("TAB_ECommerceProdutosDisponivel");
            HasKey(s => s.Cod);
        }
    }
}
