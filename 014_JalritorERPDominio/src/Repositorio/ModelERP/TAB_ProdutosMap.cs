/*
 * Maps the TAB_Produtos entity to the database for Entity Framework 6: the table name, the primary
 * key, the column types of its decimal and string properties, and every relationship in which a
 * product is the principal. All of the work happens in the constructor, which only records
 * settings on the configuration and never touches the database. The settings take effect once an
 * instance is added to a DbModelBuilder's configurations while the model is built, and they shape
 * both queries and any schema EF generates. Each relationship names both navigations and the
 * foreign key property, so the dependent types must expose matching members.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Being internal, it can only be registered from inside this assembly; EF reads it while
    /// building the model, so a change here shows up only in a newly built model.
    /// </summary>
    internal class TAB_ProdutosMap : EntityTypeConfiguration<TAB_Produtos>
    {
        /// <summary>
        /// Call order does not matter to EF, because each call adds to the same pending
        /// configuration before the model is built; the calls run from table and key, to scalar
        /// facets, to relationships.
        /// </summary>
        public TAB_ProdutosMap()
        {
            // Sets the table name explicitly so it does not depend on EF's pluralizing table-name
            // convention, which would otherwise derive a name from the class name.
            this.ToTable("TAB_Produtos");
            // Cod is the single-column primary key; every HasForeignKey below refers to it, and
            // the one-to-zero-or-one link further down reuses it as the dependent's own key value.
            this.HasKey(s => s.Cod);

            // Every property from here through QuantidadeProdutosEmbalagem uses SQL Server money,
            // a fixed-point type of 19 digits with 4 after the point. Precision 19,4 matches that
            // type, so EF's parameter facets agree with the column. A weight of 12.5 is stored as
            // 12.5000, and the smallest nonzero step is 0.0001.
            this.Property(e => e.PesoBruto)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.PercentualIPI)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.PesoSaco)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.PesoLiquido)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.Peso)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.CustoCotacaoLiquido)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.QuantidadeCompra)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.QuantidadeVenda)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.PercentualDescontoMaximoPrecos)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.PercentualCorrecaoPrecos)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // The dimension fields use the same four-decimal money mapping as the weights. A
            // measure such as 0.12345 cannot be held exactly, because it needs the fifth decimal
            // place that only ConversorUnidadeTributavel below provides.
            this.Property(e => e.Altura)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.Largura)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.Comprimento)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.Cubagem)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // The Aliquota fields and MVA also use money, so a value of 1.65 is kept as 1.6500.
            // They are not limited to the narrower 7,4 range that the Taxa fields further down
            // use.
            this.Property(e => e.AliquotaISSQN)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.AliquotaIRRF)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.MVA)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.AliquotaPIS)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.AliquotaCOFINS)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.BaseCalculoST)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.ConversorUnidadeVolumeEmbalagem)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.PrecoPauta)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.TaxaCDO)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.QuantidadeProdutosEmbalagem)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // From here the Taxa fields use decimal(7,4) and set no explicit column type. That
            // gives 7 digits in total, 4 after the point and 3 before it. The largest magnitude
            // that fits is 999.9999, so 1000 does not fit the column, while 2.5 is stored as
            // 2.5000.
            this.Property(e => e.TaxaFETHAB)
                .HasPrecision(7, 4);

            this.Property(e => e.TaxaIMAFIR)
                .HasPrecision(7, 4);

            // decimal(15,5) leaves 10 integer digits and 5 decimals, and this is the only property
            // here with a fifth decimal place. A factor of 0.00125 fits exactly, while the money
            // columns above stop at 0.0001.
            this.Property(e => e.ConversorUnidadeTributavel)
                .HasPrecision(15, 5);

            // Limits CodigoANP to 9 characters; EF6 validation checks this length on SaveChanges
            // when validation is enabled, and a generated column is sized to 9. With no
            // IsFixedLength call, it maps as variable length.
            this.Property(e => e.CodigoANP)
                .HasMaxLength(9);

            this.Property(e => e.TaxaFUNDERSUL)
                .HasPrecision(7, 4);

            this.Property(e => e.TaxaFUNDEMS)
                .HasPrecision(7, 4);

            this.Property(e => e.TaxaIAGRO)
                .HasPrecision(7, 4);

            this.Property(e => e.TaxaFUNDEINFRA)
                .HasPrecision(7, 4);

            // The pattern from here on: HasMany names the collection on the product, WithRequired
            // or WithOptional names the back-reference on the dependent, and HasForeignKey names
            // the dependent's column that points at Cod. WithOptional makes that column nullable,
            // so a dependent row may exist with no product. WithRequired means every dependent row
            // must reference an existing product.
            this.HasMany(e => e.TAB_AurynProdutos)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            // Cascade is off on this required link, so the database's foreign key rejects deleting
            // a product that still has rows here; those rows must be removed or pointed at another
            // product first. On optional links, EF nulls the key only on dependents already loaded
            // into the context, and unloaded dependents still block the delete.
            this.HasMany(e => e.TAB_AgendamentoEntregaItens)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ClientesProdutosPrecos)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_Contratos)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            // Uses its own key column, CodProdutosFaturamentoVenda, and its own navigation pair.
            // Naming both ends keeps this link separate from the TAB_Contratos link above, which
            // goes through CodProdutos.
            this.HasMany(e => e.TAB_ContratosFaturamentoVenda)
                .WithOptional(e => e.TAB_ProdutosFaturamentoVenda)
                .HasForeignKey(e => e.CodProdutosFaturamentoVenda)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ComprasItensFaltantes)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ContratosItensAtendidos)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_Kardex)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProcessoClassificacaoSementes)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            // Links through CodProdutoPronto instead of CodProdutos, with the back-reference
            // TAB_Produtos_Pronto. TAB_Producoes below is a separate collection keyed on
            // CodProdutos.
            this.HasMany(e => e.TAB_Producao)
                .WithOptional(e => e.TAB_Produtos_Pronto)
                .HasForeignKey(e => e.CodProdutoPronto)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_Producoes)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProducoesComponentes)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProducoesSementes)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            // The only cascading relationship here: a one-to-zero-or-one link with no
            // HasForeignKey call. The TAB_ProdutosAgrotoxicos row therefore uses the product's Cod
            // as its own primary key, and at most one such row can exist per product. Deleting a
            // product also removes this row, through the database cascade and for an instance
            // tracked in the context.
            this.HasOptional(e => e.TAB_ProdutosAgrotoxicos)
                .WithRequired(e => e.TAB_Produtos)
                .WillCascadeOnDelete(true);

            this.HasMany(e => e.TAB_ProdutosICMS)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosICMSSTPautaFiscal)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosICMSSTRetidoAnteriormente)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_NotasItens)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_NotasImpostosProvenienteDocumentoFiscal)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_OrdemCompraItens)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_OrdensServicosNewProdutos)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_OrdensServicosNewProdutosComponentes)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_OrdensServicosNewProdutosComposicoes)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_PedidosItensComponentes)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_PedidosItensFasesObra)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            // Links through the plain CodProdutos column but reaches the product through the
            // TAB_ProdutosKitPai back-reference, and the link is optional.
            // TAB_PedidosItens_ProdutosKitPai below has the same shape.
            this.HasMany(e => e.TAB_PreVendaItens_ProdutosKitPai)
                .WithOptional(e => e.TAB_ProdutosKitPai)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_PreVendaDevolucaoItens)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_PedidosItens_ProdutosKitPai)
                .WithOptional(e => e.TAB_ProdutosKitPai)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_PedidosRupturas)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_PeriodosPremiacoesProdutos)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosAgrotoxicosIntegracoes)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosAlteracoes)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosCodigoBarra)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosCodigosBeneficioFiscal)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosECommerce)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosEcommerceImagens)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosEstoque)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosFormacaoPrecos)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosFormulacoes)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosFormulacoesComponentes)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            // Pairs with TAB_ProdutosFormulacoesComponentes above. That link is optional through
            // CodProdutos; this one is required through CodComponentes, with back-reference
            // TAB_Produtos_Componentes. Mapping each key column explicitly stops EF from merging
            // the two links or inventing a key column of its own.
            this.HasMany(e => e.TAB_ProdutosFormulacoesComponentes_Componentes)
                .WithRequired(e => e.TAB_Produtos_Componentes)
                .HasForeignKey(e => e.CodComponentes)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosFornecedores)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosFornecedoresAssociar)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosGraos)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosImagens)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosPrecos)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosPrecosMovimentacoes)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosSementesIntegracoesEstaduais)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosValorComercial)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosValorComercialMovimentacao)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosVendaCompraFutura)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RegrasEnvioDocumentosProdutos)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RegrasICMS)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RegrasPisCofins)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RegrasPromocoes)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_Romaneios)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_SementesTermoAditivo)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_SementesTermosConformidade)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_SigiProdutos)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            // This link and TAB_ProdutosKit_Pai below are both required and both without cascade.
            // A product therefore cannot be deleted while it is still referenced by CodProdutos
            // here or by CodProdutosPai below.
            this.HasMany(e => e.TAB_ProdutosKit)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosKit_Pai)
                .WithRequired(e => e.TAB_Produtos_Pai)
                .HasForeignKey(e => e.CodProdutosPai)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ComexProcessosProdutos)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RequisicoesComprasProdutos)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosPrecosRegrasProdutos)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            // Collections with prefixes such as agrotoxico_, crm_ and frota_ follow the same
            // rules. Whether a dependent's key is nullable comes only from the WithRequired or
            // WithOptional call: frota_TAB_Contas may hold rows without a product, while
            // crm_TAB_AtividadesProdutos may not.
            this.HasMany(e => e.agrotoxico_TAB_NotasIntegracoes)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.agrotoxico_TAB_Receita)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.agrotoxico_TAB_ReceitaAgronomicaRecomendacoes)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.crm_TAB_AtividadesProdutos)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.frota_TAB_Contas)
                .WithOptional(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.rastreabilidade_TAB_InscricoesCampos)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.sellout_TAB_ProdutosEstoqueClientes)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);

            // A new dependent collection uses the same chain of calls. Leaving out
            // WillCascadeOnDelete(false) on a required link would fall back to EF's default of
            // cascading deletes for that link.
            this.HasMany(e => e.TAB_TratamentosSementes)
                .WithRequired(e => e.TAB_Produtos)
                .HasForeignKey(e => e.CodProdutos)
                .WillCascadeOnDelete(false);
        }
    }
}
