/*
 * Configures, through Entity Framework 6's fluent API, how the TAB_Bancos entity maps to its
 * table: its key, the precision of four decimal amounts, and the one-to-many links from a bank to
 * the rows that reference it. Each link uses the dependent's CodBancos property as the foreign key
 * and has cascade delete turned off. The configuration only takes effect once it is added to a
 * model builder's configurations.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Being internal, this class can only be registered with a model builder from code in the same
    /// assembly.
    /// </summary>
    internal class TAB_BancosMap : EntityTypeConfiguration<TAB_Bancos>
    {
        public TAB_BancosMap()
        {
            this.ToTable("TAB_Bancos");
            // The anonymous type has a single member, so the key is Cod alone, the same as mapping
            // s => s.Cod.
            this.HasKey(s => new
            {
                s.Cod
            });

            // Precision 5 with scale 2 allows at most three integer digits, so the largest
            // storable value is 999.99; a value such as 1000.00 does not fit the column.
            this.Property(e => e.IntermediadorPagamentoMulta)
                .HasPrecision(5, 2);

            this.Property(e => e.IntermediadorPagamentoJurosMora)
                .HasPrecision(5, 2);

            // The money column type holds four decimal places, which matches the scale of 4 set
            // here; precision 19 describes that type's digit range.
            this.Property(e => e.CobrancaValorJurosMoraDia)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.CobrancaMulta)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // WithRequired makes this dependent's CodBancos mandatory. With cascade delete off,
            // deleting a bank that certificate rows still reference is refused by the foreign key
            // instead of removing those rows.
            this.HasMany(e => e.TAB_BancosCertificados)
                .WithRequired(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            // WithOptional allows a dependent row whose CodBancos is null, so it can exist with no
            // bank.
            this.HasMany(e => e.TAB_BancosEmpresas)
                .WithOptional(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_BancosWebhooks)
                .WithRequired(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_Contratos)
                .WithOptional(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_EcommerceFormasPagamento)
                .WithOptional(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroAdiantamentosFormasPagamento)
                .WithOptional(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroBancosCaixa)
                .WithOptional(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroBancosCaixaCego)
                .WithRequired(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos)
                .WithRequired(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroBancosCaixaFechamento)
                .WithRequired(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroIntegracoesBancosArquivos)
                .WithRequired(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroOcorrencias)
                .WithOptional(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroTitulosCobrancasRetornos)
                .WithRequired(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroTitulosPagamentosRetornos)
                .WithRequired(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_OrdensServicosNew)
                .WithOptional(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            // On this entity the foreign key property is the lower-case codBancos, not CodBancos
            // as in the other links.
            this.HasMany(e => e.TAB_PedidosFormasPagamento)
                .WithOptional(e => e.TAB_Bancos)
                .HasForeignKey(e => e.codBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos)
                .WithRequired(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosBancos)
                .WithRequired(e => e.TAB_Bancos)
                .HasForeignKey(e => e.CodBancos)
                .WillCascadeOnDelete(false);
        }
    }
}
