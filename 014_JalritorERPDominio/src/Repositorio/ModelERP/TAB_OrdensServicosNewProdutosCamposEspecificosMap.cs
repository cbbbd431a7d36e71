/*
 * Maps TAB_OrdensServicosNewProdutosCamposEspecificos to its same-named table with Cod as primary
 * key. No relationships or column types are set here, so Entity Framework conventions decide the
 * rest.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_OrdensServicosNewProdutosCamposEspecificosMap : EntityTypeConfiguration<TAB_OrdensServicosNewProdutosCamposEspecificos>
    {
        public TAB_OrdensServicosNewProdutosCamposEspecificosMap()
        {
            // Table & Column Mappings
            ToTable("TAB_OrdensServicosNewProdutosCamposEspecificos");

            //PK
            HasKey(s => s.Cod);


        }
    }
}
