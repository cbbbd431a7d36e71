/*
 * Maps the TAB_RegrasPisCofinsEmpresas entity to the table of the same name, keyed by Cod.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_RegrasPisCofinsEmpresasMap : EntityTypeConfiguration<TAB_RegrasPisCofinsEmpresas>
    {

        public TAB_RegrasPisCofinsEmpresasMap()
        {
            ToTable("TAB_RegrasPisCofinsEmpresas");

            HasKey(s => s.Cod);
        }
    }

}
