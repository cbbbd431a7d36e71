/*
 * Configures how Entity Framework 6 maps the TAB_NotasItens entity onto the table of the same
 * name. It sets Cod as the key and gives many decimal properties an explicit SQL precision and
 * scale, most of them with the SQL Server money type. It also declares seven one-to-many links
 * from an item row to child entities. All settings are made in the constructor and take effect
 * only once an instance is added to the model builder's configurations, so they must agree with
 * the real database columns.
 */
using System.Data.Entity.Core.Objects;
using System.Data.Entity.Infrastructure;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.Infrastructure;
    using System.Data.Entity.ModelConfiguration;
    using System.Data.Entity.Core.Objects;

    // TAB_NotasItens
    //
    internal class TAB_NotasItensMap : EntityTypeConfiguration<TAB_NotasItens>
    {
        /// <summary>
        /// The constructor holds the whole configuration; each fluent call adds one rule for the
        /// TAB_NotasItens entity type to the model being built.
        /// </summary>
        public TAB_NotasItensMap()
        {
            // Primary Key
            this.ToTable("TAB_NotasItens");
            // Cod is the single-column primary key, and every foreign key declared below
            // (CodNotasItens, CodNotasItensReferenciada, CodNotasItensSaida, CodNotasItensCompra,
            // CodNotasItensICMSSTRetidoCompra) refers to it, so their types must match it.
            this.HasKey(s => s.Cod);

            // Properties
            this.Property(s => s.AliqCofins).HasPrecision(19, 4).HasColumnType("money");
            // On money columns HasPrecision(19, 4) repeats the fixed size of the SQL Server money
            // type: up to 15 digits before the point and 4 after, so a rate such as 12.34567
            // cannot keep its fifth decimal.
            this.Property(s => s.AliqCofinsImportacaoCredito).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.AliqIRRF).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.AliqISSQN).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.AliqPis).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.AliquotaCofinsRetencao).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.AliquotaDifal).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.AliquotaFCP).HasPrecision(19, 4).HasColumnType("money");
            // Columns without a column type become decimal(p, s), where p counts all digits and s
            // those after the point: (5, 2) allows at most 999.99, enough for a percentage but not
            // for an amount, and without this call EF6 would assume decimal(18, 2).
            this.Property(s => s.AliquotaFCPICMS).HasPrecision(5, 2);
            this.Property(s => s.AliquotaFCPST).HasPrecision(5, 2);
            this.Property(s => s.AliquotaICMDiferido).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.AliquotaPisRetencao).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.AliquotaTotalTributosEstadual).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.AliquotaTotalTributosFederal).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.AliquotaTotalTributosMunicipal).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.BaseCalculoCofins).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.BaseCalculoFCP).HasPrecision(19, 4).HasColumnType("money");
            // (15, 2) leaves 13 integer digits and two decimals, so a base of 1234.567 ends up as
            // 1234.57, unlike the four-decimal money bases above.
            this.Property(s => s.BaseCalculoFCPICMS).HasPrecision(15, 2);
            this.Property(s => s.BaseCalculoFCPST).HasPrecision(15, 2);
            this.Property(s => s.BaseCalculoFCPSTRetidoCompra).HasPrecision(15, 2);
            this.Property(s => s.BaseCalculoICMSubstituicao).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.BaseCalculoICMSubstituicaoRetidoCompra).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.BaseCalculoIPI).HasPrecision(19, 4).HasColumnType("money");
            // The ISSQN bases use (20, 2), while ValorISSQN further down uses (20, 4), giving 18
            // and 16 integer digits respectively.
            this.Property(s => s.BaseCalculoISSQN).HasPrecision(20, 2);
            this.Property(s => s.BaseCalculoISSQNRetido).HasPrecision(20, 2);
            this.Property(s => s.BaseCalculoPis).HasPrecision(19, 4).HasColumnType("money");
            // (20, 8) keeps eight decimals with twelve integer digits, so unit-level values like
            // 0.12345678 survive a save and reload unchanged.
            this.Property(s => s.CustoBaseAVista).HasPrecision(20, 8);
            this.Property(s => s.CustoReal).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.CustoTabela).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.MVA).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.OutrosValoresAdicionaisCompra).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.OutrosValoresComerciaisCompra).HasPrecision(19, 4).HasColumnType("money");
            // (7, 4) allows up to 999.9999, four decimals for this percentage, while the
            // neighbouring (5, 2) percentages keep only two.
            this.Property(s => s.PercentualAliquotaFCPSTRetidoCompra).HasPrecision(7, 4);
            this.Property(s => s.PercentualAliquotaICMEfetivo).HasPrecision(5, 2);
            this.Property(s => s.PercentualAliquotaICMSSN).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.PercentualAliquotaIPI).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.PercentualAliquotaSubstituicaoTributariaRetidoCompra).HasPrecision(5, 2);
            this.Property(s => s.PercentualComissaoVendedor).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.PercentualComissaoGerente).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.PercentualComissaoVendedorAuxiliar).HasPrecision(19, 4).HasColumnType("money");
            // Discount percentages use (9, 6): three integer digits and six decimals, so 12.345678
            // is stored exactly and 100 still fits.
            this.Property(s => s.PercentualDesconto).HasPrecision(9, 6);
            this.Property(s => s.PercentualDescontoFinanceiro).HasPrecision(9, 6);
            this.Property(s => s.PercentualFinanceiro).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.PercentualSubstituicaoTributaria).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.PrecoPautaICMSST).HasPrecision(16, 2);
            this.Property(s => s.PrecoTabela).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.PrecoTabelaFlex).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.PrecoVendaBaseAVista).HasPrecision(20, 8);
            this.Property(s => s.QuantidadeBruta).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.QuantidadeLiquida).HasPrecision(19, 4).HasColumnType("money");
            // (15, 4) gives the taxable quantity four decimals, like the money-typed quantities
            // above, but as a plain decimal with 11 integer digits.
            this.Property(s => s.QuantidadeLiquidaTributavel).HasPrecision(15, 4);
            this.Property(s => s.ValorAbatimento).HasPrecision(15, 2);
            this.Property(s => s.ValorAcrescimo).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorBase).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorBaseICMEfetivo).HasPrecision(15, 2);
            this.Property(s => s.ValorBaseICMSDesonerado).HasPrecision(15, 2);
            this.Property(s => s.ValorCDO).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorCOFINS).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorCofinsImportacaoCredito).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorCofinsRetencao).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorCSLL).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorComercial).HasPrecision(20, 4);
            this.Property(s => s.ValorMedioComercial).HasPrecision(20, 4);
            this.Property(s => s.ValorCusto).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorCustoMedio).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorDesconto).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorDescontoProcessoImportacao).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorDescontoUnitario).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorDespesas).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorDespesasImportacao).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorDiferencialAliquota).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorDiferencialAliquotaCompra).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorDiferencialAliquotaUFDestino).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorDiferencialAliquotaUFOrigem).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorFCP).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorFCPICMS).HasPrecision(15, 2);
            this.Property(s => s.ValorFCPST).HasPrecision(15, 2);
            this.Property(s => s.ValorFCPSTRetidoCompra).HasPrecision(15, 2);
            this.Property(s => s.ValorFETHAB).HasPrecision(15, 2);
            this.Property(s => s.ValorFrete).HasPrecision(19, 4).HasColumnType("money");
            // (8, 4) caps this value at 9999.9999, the narrowest integer range among the Valor
            // columns mapped here.
            this.Property(s => s.ValorFreteEmbutidoTabelaPreco).HasPrecision(8, 4);
            this.Property(s => s.ValorGuiaSTCompra).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorGuiaFCPSTCompra).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorICM).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorICMDiferido).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorICMEfetivo).HasPrecision(15, 2);
            this.Property(s => s.ValorICMOperacao).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorICMSDesonerado).HasPrecision(15, 2);
            this.Property(s => s.ValorICMSRetidoCompra).HasPrecision(15, 2);
            this.Property(s => s.ValorICMSSN).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorII).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorIMAFIR).HasPrecision(15, 2);
            this.Property(s => s.ValorINSS).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorIPI).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorIRRF).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorIsentoICM).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorISSQN).HasPrecision(20, 4);
            this.Property(s => s.ValorOutrasDeducoesNFSE).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorOutrasICM).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorPIS).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorPisRetencao).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorRetISSQN).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorSubstituicaoTributaria).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorSubstituicaoTributariaRetidoCompra).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorTotal).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorTotalDescontoComissao).HasPrecision(19, 4).HasColumnType("money");
            // (15, 6) keeps six decimals for this total but leaves only nine integer digits.
            this.Property(s => s.ValorTotalDescontoFinanceiro).HasPrecision(15, 6);
            this.Property(s => s.ValorTotalTributosEstadual).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorTotalTributosFederal).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorTotalTributosMunicipal).HasPrecision(19, 4).HasColumnType("money");
            // ValorUnitario and ValorUnitarioTributavel use (20, 8), while ValorUnitarioOriginal
            // on the next line is money with four decimals, so copying a unit price into it can
            // drop digits.
            this.Property(s => s.ValorUnitario).HasPrecision(20, 8);
            this.Property(s => s.ValorUnitarioOriginal).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorUnitarioTributavel).HasPrecision(20, 8);
            this.Property(s => s.ValorFlex).HasPrecision(15, 2);
            this.Property(s => s.ValorFUNDERSUL).HasPrecision(15, 2);
            this.Property(s => s.ValorFUNDEMS).HasPrecision(15, 2);
            this.Property(s => s.PercentualDescontoRegraPromocao).HasPrecision(5, 2);
            this.Property(s => s.ValorDescontoUnitarioRegraPromocao).HasPrecision(15, 4);
            this.Property(s => s.BaseCalculoIRRF).HasPrecision(20, 2).HasColumnType("money");
            this.Property(s => s.ValorIAGRO).HasPrecision(15, 2);
            this.Property(s => s.ValorFUNDEINFRA).HasPrecision(15, 2);

            // Relationships
            this.HasMany(e => e.TAB_NotasItensEntregas)
                .WithRequired(e => e.TAB_NotasItens)
                .HasForeignKey(e => e.CodNotasItens)
                .WillCascadeOnDelete(false);

            // Each WithRequired link, including the deliveries link just above, makes the child's
            // foreign key non-nullable, so every child row must point at an existing item; with
            // WillCascadeOnDelete(false), deleting an item that still has such children fails on
            // the foreign key until they are removed or repointed.
            this.HasMany(e => e.TAB_NotasItensLote)
                .WithRequired(e => e.TAB_NotasItens)
                .HasForeignKey(e => e.CodNotasItens)
                .WillCascadeOnDelete(false);

            // Each HasMany collection is paired with exactly one navigation and one key column on
            // the child; here both carry the Referenciada suffix instead of the plain
            // TAB_NotasItens and CodNotasItens names.
            this.HasMany(e => e.TAB_NotasItensRateioFreteCTe)
                .WithRequired(e => e.TAB_NotasItensReferenciada)
                .HasForeignKey(e => e.CodNotasItensReferenciada)
                .WillCascadeOnDelete(false);

            // TAB_NotasItensRessarcimentoICMSST points to items twice: this link uses
            // CodNotasItensSaida with the TAB_NotasItens navigation, the next uses
            // CodNotasItensCompra with TAB_NotasItens1, and swapping a collection, navigation or
            // key between the two pairs would show rows under the wrong item.
            this.HasMany(e => e.TAB_NotasItensRessarcimentoICMSST)
                .WithRequired(e => e.TAB_NotasItens)
                .HasForeignKey(e => e.CodNotasItensSaida)
                .WillCascadeOnDelete(false);

            // Both links to that table are required, so each row needs valid items in
            // CodNotasItensSaida and CodNotasItensCompra, and neither item can be deleted while
            // the row exists.
            this.HasMany(e => e.TAB_NotasItensRessarcimentoICMSST1)
                .WithRequired(e => e.TAB_NotasItens1)
                .HasForeignKey(e => e.CodNotasItensCompra)
                .WillCascadeOnDelete(false);

            // WithOptional makes CodNotasItensICMSSTRetidoCompra nullable, so product rows may
            // exist without an item; with cascade off the database neither clears nor deletes
            // them, so rows still pointing at an item block its delete.
            this.HasMany(e => e.TAB_ProdutosICMSSTRetidoAnteriormente)
                .WithOptional(e => e.TAB_NotasItens)
                .HasForeignKey(e => e.CodNotasItensICMSSTRetidoCompra)
                .WillCascadeOnDelete(false);

            // Same optional pattern as the previous link; the key column on the product side is
            // named CodNotasItens, the same name the required links use on their own tables.
            this.HasMany(e => e.TAB_ProdutosVendaCompraFutura)
                .WithOptional(e => e.TAB_NotasItens)
                .HasForeignKey(e => e.CodNotasItens)
                .WillCascadeOnDelete(false);
        }
    }
}
