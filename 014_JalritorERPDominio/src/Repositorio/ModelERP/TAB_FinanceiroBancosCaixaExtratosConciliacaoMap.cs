/*
 * Maps the TAB_FinanceiroBancosCaixaExtratosConciliacao entity to the table of the same name, with
 * Cod as the primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroBancosCaixaExtratosConciliacaoMap : EntityTypeConfiguration<TAB_FinanceiroBancosCaixaExtratosConciliacao>
    {
        public TAB_FinanceiroBancosCaixaExtratosConciliacaoMap()
        {
            ToTable("TAB_FinanceiroBancosCaixaExtratosConciliacao");
            this.HasKey(s => s.Cod);
        }
    }
}
