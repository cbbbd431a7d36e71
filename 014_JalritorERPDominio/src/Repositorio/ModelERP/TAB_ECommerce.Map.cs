/*
 * Configures the Entity Framework mapping of TAB_ECommerce: its table, its key Cod, the precision
 * of ValorPedidoMinimo, and twenty one-to-many links from dependent tables that reference a store
 * by a foreign key. Eighteen of these links are required and two are optional. Every link has
 * cascade delete turned off, so removing a store never deletes its dependents. All of this
 * configuration happens in the constructor.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// The class is internal and does all its work in its constructor, so the mapping takes effect
    /// only once an instance is added to a DbModelBuilder's configurations.
    /// </summary>
    internal class TAB_ECommerceMap : EntityTypeConfiguration<TAB_ECommerce>
    {
        public TAB_ECommerceMap()
        {
            ToTable("TAB_ECommerce");
            HasKey(s => s.Cod);

            // In a required link the dependent's foreign key cannot be null. With cascade off, a
            // store that still has such rows cannot be deleted until those rows are removed or
            // moved.
            HasMany(e => e.TAB_EcommerceCategorias)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodECommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ECommerceEmpresasEstoquePortal)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodECommerce)
                .WillCascadeOnDelete(false);

            // The casing of the foreign key property differs between dependents, for example
            // CodEcommerce here and CodECommerce above. Each lambda must name the property exactly
            // as it is declared on that dependent type.
            HasMany(e => e.TAB_EcommerceFormasPagamento)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodEcommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_EcommerceStatusAtualizacao)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodEcommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_EcommerceStatusCancelamento)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodEcommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_EcommerceStatusIntegracao)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodECommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ECommerceStatus)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodECommerce)
                .WillCascadeOnDelete(false);

            // Notes link through WithOptional, so a note's CodECommerce may be null and a note
            // need not belong to any store.
            HasMany(e => e.TAB_Notas)
                .WithOptional(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodECommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ProdutosECommerce)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodECommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ProdutosECommerceGrade)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodEcommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ProdutosECommerceGradeTipo)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodEcommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ECommerceUsuariosTeste)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodECommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ProdutosImagensECommerce)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodECommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_EcommerceDestaques)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodEcommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ECommerceProdutosPrecosTipos)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodECommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ECommerceFuncionarios)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodECommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ECommerceNaturezaOperacao)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodECommerce)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_FinanceiroTitulosECommerce)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodECommerce)
                .WillCascadeOnDelete(false);

            // This is the second optional link. Clients reference a store through the separate key
            // CodEcommerceUltimaAlteracao, using the paired navigation
            // TAB_Ecommerce_CodEcommerceUltimaAlteracao, and a client may leave that key null.
            HasMany(e => e.TAB_Clientes_CodEcommerceUltimaAlteracao)
                .WithOptional(e => e.TAB_Ecommerce_CodEcommerceUltimaAlteracao)
                .HasForeignKey(e => e.CodEcommerceUltimaAlteracao)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ClientesECommerce)
                .WithRequired(e => e.TAB_ECommerce)
                .HasForeignKey(e => e.CodECommerce)
                .WillCascadeOnDelete(false);

            // ValorPedidoMinimo uses 19 digits with 4 decimals, for example up to
            // 999999999999999.9999.
            Property(x => x.ValorPedidoMinimo)
                .HasPrecision(19, 4);
        }
    }
}
