/*
 * Maps the e-commerce variant entity to TAB_ProdutosECommerceVariantes with primary key Cod. Its
 * required link to the parent e-commerce product is declared from the parent side in
 * TAB_ProdutosECommerceMap.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using Evvavex.RegrasPromocoes;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_ProdutosECommerceVariantesMap : EntityTypeConfiguration<TAB_ProdutosECommerceVariantes>
    {
        public TAB_ProdutosECommerceVariantesMap()
        {
            this.ToTable("TAB_ProdutosECommerceVariantes");
            this.HasKey(s => s.Cod);
        }
    }
}
