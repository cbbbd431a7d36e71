using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.DbEnums;
using Jalritor.ERP.Dominio.Repositorio.ModelERP.Functions;
using Jalritor.Util.Entity;
using Jalritor.Util.General;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Maps online store variant entries with default column settings.
    /// </summary>
    class TAB_ProdutosECommerceGradeMap : EntityTypeConfiguration<TAB_ProdutosECommerceGrade>
    {
        public TAB_ProdutosECommerceGradeMap()
        {
            ToTable("TAB_ProdutosECommerceGrade");
            HasKey(s => s.Cod);
        }
    }
}
