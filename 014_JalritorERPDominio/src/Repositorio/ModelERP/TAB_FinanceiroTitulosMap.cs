/*
 * Maps TAB_FinanceiroTitulos for Entity Framework 6: its table and Cod key, ten amount properties
 * stored as SQL Server money, and nine one-to-many links to child tables through
 * CodFinanceiroTitulos. Each link states whether a child row may exist without a parent (optional)
 * or must have one (required), and every one of the nine turns cascading delete off.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroTitulosMap : EntityTypeConfiguration<TAB_FinanceiroTitulos>
    {
        public TAB_FinanceiroTitulosMap()
        {
            this.ToTable("TAB_FinanceiroTitulos");
            // Cod does not match Entity Framework's key convention of Id or <Type>Id, so the key
            // must be declared here or model building fails with no key defined.
            this.HasKey(s => s.Cod);

            // Money is SQL Server's fixed 19-digit, four-decimal type, so HasPrecision(19, 4)
            // agrees with it. For example, 12.5 is stored as 12.5000, and digits past the fourth
            // decimal cannot be kept.
            this.Property(e => e.ComissaoVendedor)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.ComissaoVendedorAuxiliar)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.DescontoAntecipacao)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.DescontoPontualidade)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // DescontoPontualidadePercentual gets the same money type as the amounts, so a value
            // such as 2.5 is held as 2.5000 under the same four-decimal limit.
            this.Property(e => e.DescontoPontualidadePercentual)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.DescontoPontualidadeValor)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.Taxa)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.Valor)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.ValorTaxaCartao)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.ValorPago)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // An optional link makes CodFinanceiroTitulos nullable on that child, so its rows may
            // exist with no TAB_FinanceiroTitulos parent.
            this.HasMany(e => e.TAB_DespesasVexpenses)
                .WithOptional(e => e.TAB_FinanceiroTitulos)
                .HasForeignKey(e => e.CodFinanceiroTitulos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroOcorrencias)
                .WithOptional(e => e.TAB_FinanceiroTitulos)
                .HasForeignKey(e => e.CodFinanceiroTitulos)
                .WillCascadeOnDelete(false);

            // A required link needs a non-null CodFinanceiroTitulos on every child row. Since
            // nothing cascades, deleting a TAB_FinanceiroTitulos row fails at the database while
            // any such child still refers to it.
            this.HasMany(e => e.TAB_FinanceiroTitulosArquivos)
                .WithRequired(e => e.TAB_FinanceiroTitulos)
                .HasForeignKey(e => e.CodFinanceiroTitulos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroTitulosCentrosCusto)
                .WithRequired(e => e.TAB_FinanceiroTitulos)
                .HasForeignKey(e => e.CodFinanceiroTitulos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroTitulosCobranca)
                .WithRequired(e => e.TAB_FinanceiroTitulos)
                .HasForeignKey(e => e.CodFinanceiroTitulos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroTitulosCobrancasRetornos)
                .WithOptional(e => e.TAB_FinanceiroTitulos)
                .HasForeignKey(e => e.CodFinanceiroTitulos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroTitulosECommerce)
                .WithRequired(e => e.TAB_FinanceiroTitulos)
                .HasForeignKey(e => e.CodFinanceiroTitulos)
                .WillCascadeOnDelete(false);

            // For optional children, Entity Framework nulls the foreign key of dependents it has
            // loaded when the parent is deleted. Rows it has not loaded still block the delete
            // through the constraint.
            this.HasMany(e => e.TAB_FinanceiroTitulosPagamentos)
                .WithOptional(e => e.TAB_FinanceiroTitulos)
                .HasForeignKey(e => e.CodFinanceiroTitulos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroTitulosPagamentosRetornos)
                .WithOptional(e => e.TAB_FinanceiroTitulos)
                .HasForeignKey(e => e.CodFinanceiroTitulos)
                .WillCascadeOnDelete(false);
        }
    }
}
