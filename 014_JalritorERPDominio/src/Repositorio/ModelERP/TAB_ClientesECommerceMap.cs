/*
 * Maps the TAB_ClientesECommerce entity to the table of the same name, keyed by Cod.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ClientesECommerceMap : EntityTypeConfiguration<TAB_ClientesECommerce>
    {

        public TAB_ClientesECommerceMap()
        {
            ToTable("TAB_ClientesECommerce");

            HasKey(s => s.Cod);
        }
    }

}
