/*
 * Maps TAB_ECommerceNaturezaOperacao to the table of the same name, using Cod as the primary key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ECommerceNaturezaOperacaoMap : EntityTypeConfiguration<TAB_ECommerceNaturezaOperacao>
    {

        public TAB_ECommerceNaturezaOperacaoMap()
        {
            ToTable("TAB_ECommerceNaturezaOperacao");

            HasKey(s => s.Cod);
        }
    }

}
