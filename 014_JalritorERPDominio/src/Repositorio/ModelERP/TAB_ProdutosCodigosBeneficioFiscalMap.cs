/*
 * Maps TAB_ProdutosCodigosBeneficioFiscal to the table of the same name, using Cod as primary key
 * and no other settings.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosCodigosBeneficioFiscalMap : EntityTypeConfiguration<TAB_ProdutosCodigosBeneficioFiscal>
    {
        public TAB_ProdutosCodigosBeneficioFiscalMap()
        {
            ToTable("TAB_ProdutosCodigosBeneficioFiscal");
            HasKey(s => s.Cod);
        }
    }
}
