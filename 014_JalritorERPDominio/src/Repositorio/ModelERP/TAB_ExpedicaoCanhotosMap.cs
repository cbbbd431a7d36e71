/*
 * Entity Framework mapping that ties TAB_ExpedicaoCanhotos to its table and keys it on Cod; no
 * columns or relationships are configured here.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ExpedicaoCanhotosMap : EntityTypeConfiguration<TAB_ExpedicaoCanhotos>
    {
        public TAB_ExpedicaoCanhotosMap()
        {

            //Nome da tabela
            this.ToTable("TAB_ExpedicaoCanhotos");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}
