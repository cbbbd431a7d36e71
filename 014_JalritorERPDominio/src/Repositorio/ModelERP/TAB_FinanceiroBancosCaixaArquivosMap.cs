/*
 * Maps TAB_FinanceiroBancosCaixaArquivos to the table of the same name and sets Cod as its primary
 * key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_FinanceiroBancosCaixaArquivosMap : EntityTypeConfiguration<TAB_FinanceiroBancosCaixaArquivos>
    {
        public TAB_FinanceiroBancosCaixaArquivosMap()
        {
            ToTable("TAB_FinanceiroBancosCaixaArquivos");
            HasKey(s => s.Cod);
        }
    }

}
