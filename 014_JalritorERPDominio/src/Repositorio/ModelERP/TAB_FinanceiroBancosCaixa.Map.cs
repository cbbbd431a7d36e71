/*
 * Maps TAB_FinanceiroBancosCaixa to its table with Cod as its key, fixes the storage type and
 * precision of two numeric columns, and declares four links without cascade delete. One of these
 * links is required and three are optional.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroBancosCaixaMap : EntityTypeConfiguration<TAB_FinanceiroBancosCaixa>
    {
        public TAB_FinanceiroBancosCaixaMap()
        {
            ToTable("TAB_FinanceiroBancosCaixa");
            HasKey(s => s.Cod);

            // Valor is stored in the SQL Server money column type. The precision call keeps the
            // model at 19 digits with 4 decimals, which matches that type.
            Property(e => e.Valor)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // The transfer fee column holds 5 digits with 2 decimals, so values run up to 999.99.
            Property(e => e.IntermediadorPagamentoTaxaTransferencia)
                .HasPrecision(5, 2);

            // This link is optional, so a cost-centre row may have a null
            // CodFinanceiroBancosCaixa. Only the reconciliation link below is required.
            HasMany(e => e.TAB_FinanceiroBancosCaixaCentrosCusto)
                .WithOptional(e => e.TAB_FinanceiroBancosCaixa)
                .HasForeignKey(e => e.CodFinanceiroBancosCaixa)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_FinanceiroBancosCaixaExtratosConciliacao)
                .WithRequired(e => e.TAB_FinanceiroBancosCaixa)
                .HasForeignKey(e => e.CodFinanceiroBancosCaixa)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_FinanceiroBancosCaixaArquivos)
                .WithOptional(e => e.TAB_FinanceiroBancosCaixa)
                .HasForeignKey(e => e.CodFinanceiroBancosCaixa)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_DespesasVexpenses)
                .WithOptional(e => e.TAB_FinanceiroBancosCaixa)
                .HasForeignKey(e => e.CodFinanceiroBancosCaixa)
                .WillCascadeOnDelete(false);
        }
    }
}
