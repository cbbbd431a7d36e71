/*
 * Maps TAB_CategoriaSementesIntegracoesEstaduais to the table of the same name and sets Cod as its
 * key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_CategoriaSementesIntegracoesEstaduaisMap : EntityTypeConfiguration<TAB_CategoriaSementesIntegracoesEstaduais>
    {

        public TAB_CategoriaSementesIntegracoesEstaduaisMap()
        {
            ToTable("TAB_CategoriaSementesIntegracoesEstaduais");

            // Cod is neither Id nor the type name plus Id, so EF conventions would find no key
            // without this call.
            HasKey(s => s.Cod);
        }
    }

}
