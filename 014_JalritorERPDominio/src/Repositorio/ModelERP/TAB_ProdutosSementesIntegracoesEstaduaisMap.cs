/*
 * Maps TAB_ProdutosSementesIntegracoesEstaduais to the table of the same name and sets Cod as its
 * primary key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ProdutosSementesIntegracoesEstaduaisMap : EntityTypeConfiguration<TAB_ProdutosSementesIntegracoesEstaduais>
    {

        public TAB_ProdutosSementesIntegracoesEstaduaisMap()
        {
            ToTable("TAB_ProdutosSementesIntegracoesEstaduais");

            HasKey(X => X.Cod);
        }
    }

}
