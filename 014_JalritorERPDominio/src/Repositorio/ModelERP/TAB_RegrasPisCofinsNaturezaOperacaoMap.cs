/*
 * Maps TAB_RegrasPisCofinsNaturezaOperacao to the table of the same name and makes Cod its primary
 * key; no other column or relationship is configured.
 */
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_RegrasPisCofinsNaturezaOperacaoMap : EntityTypeConfiguration<TAB_RegrasPisCofinsNaturezaOperacao>
    {
        public TAB_RegrasPisCofinsNaturezaOperacaoMap()
        {
            ToTable("TAB_RegrasPisCofinsNaturezaOperacao");
            HasKey(s => s.Cod);
        }
    }
}
