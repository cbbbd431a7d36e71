/*
 * Represents one line of a product's stock kardex and derives display values from it. The raw
 * fields carry the movement, its nature-of-operation flags, the document links and the costs.
 * Read-only properties turn these into entry, exit and adjustment quantities, a document type and
 * number, and an HTML fragment showing how the unit cost was built from the attached
 * MV_EstoqueKardexHistoricoCusto. The derived properties read Situacao, and in some branches
 * Motivo, without null checks, so those fields must be set before the properties are read.
 */
using System;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    public class MV_EstoqueKardex
    {
        public int Cod { get; set; }
        public byte? TipoEstoque { get; set; }
        public int CodEmpresas { get; set; }
        public int? CodClientes { get; set; }
        public int? CodProdutosGrupos { get; set; }
        public int? CodCategorias { get; set; }
        public int CodProdutos { get; set; }
        public int? CodNaturezaOperacao { get; set; }
        public string NaturezaOperacao { get; set; }
        public bool NaturezaBonificacao { get; set; }
        public bool? NaturezaOperacaoAtualizaCusto { get; set; }
        public bool? NaturezaOperacaoDevolucaoNotaOrigem { get; set; }
        public bool? NaturezaOperacaoGravarCustoReposicaoCustoMedio { get; set; }
        public bool? NaturezaOperacaoNaoGravarCustosNF { get; set; }
        public bool? NaturezaOperacaoConsiderarIcmsSTRetidoCusto { get; set; }
        public bool? NaturezaOperacaoAtualizarCustosDevolucaoCompra { get; set; }
        public string ControleTipoEstoque { get; set; }
        public int? CodNotas { get; set; }
        public int? CodNotasOrigem { get; set; }
        public long NumeroNota { get; set; }
        public string SituacaoNota { get; set; }
        public decimal? QuantidadeNota { get; set; }
        public decimal? EstoqueOriginal { get; set; }
        public decimal? EstoqueAtual { get; set; }
        public string Lote { get; set; }
        public decimal? Custo { get; set; }
        public decimal? CustoEntradaBonificacao { get; set; }
        public decimal? CustoMedio { get; set; }
        public decimal? CustoBaseAVista { get; set; }
        public DateTime? Data { get; set; }
        public DateTime? DataReduzida { get; set; }
        public string Situacao { get; set; }
        public string Motivo { get; set; }
        public int? CodPacking { get; set; }
        public int? CodProducoesSementes { get; set; }
        public int? CodProducao { get; set; }
        public int? CodProducoes { get; set; }
        public int? CodProducoesCoprodutosSubprodutos { get; set; }
        public int? CodAgroAtividades { get; set; }
        public bool? DescarteProducaoSemente { get; set; }
        public string TipoEstoqueControlaCliente { get; set; }
        public bool MostrarHistoricoCustoUltimaCompra { get; set; }
        public decimal? SaldoNota { get; set; }

        /// <summary>
        /// Starts false on each new instance, and nothing in this class changes it.
        /// </summary>
        public bool Processado { get; set; } = false;
        /// <summary>
        /// When this is null, FormacaoCusto returns an empty string. When it is set, its components
        /// decide each line of that text.
        /// </summary>
        public MV_EstoqueKardexHistoricoCusto EstoqueKardexHistoricoCusto { get; set; }
        public string LoteGrade { get; set; }

        /// <summary>
        /// Matches Situacao "E" case-sensitively. For example, Situacao "E" with QuantidadeNota 12
        /// gives 12 here and 0 in QuantidadeSaida and QuantidadeAcerto. A null QuantidadeNota gives
        /// 0, and a null Situacao throws.
        /// </summary>
        public decimal QuantidadeEntrada
        {
            get { return Situacao.Equals("E") ? QuantidadeNota.GetValueOrDefault() : decimal.Zero; }
        }

        /// <summary>
        /// Same rule for "S". Since Situacao holds a single value, at most one of the three
        /// quantity properties is non-zero for a row.
        /// </summary>
        public decimal QuantidadeSaida
        {
            get { return Situacao.Equals("S") ? QuantidadeNota.GetValueOrDefault() : decimal.Zero; }
        }

        /// <summary>
        /// Adjustment rows ("A") report their quantity here. Any other Situacao, including lower
        /// case, makes all three properties 0.
        /// </summary>
        public decimal QuantidadeAcerto
        {
            get { return Situacao.Equals("A") ? QuantidadeNota.GetValueOrDefault() : decimal.Zero; }
        }

        /// <summary>
        /// Takes the first source that matches, in a fixed priority: nota, packing, seed production
        /// (or a Motivo containing "Produção"), then agro activity. For example, CodNotas 5 with
        /// CodPacking 9 gives "NF". Motivo is read only after the first two checks fail, and then
        /// it must not be null unless CodProducoesSementes is positive. A row with only
        /// CodProducoes set gets an empty string here.
        /// </summary>
        public string TipoDocumento
        {
            get
            {
                if (CodNotas.GetValueOrDefault() > 0) return "NF";
                else if (CodPacking.GetValueOrDefault() > 0) return "Pk";
                else if (CodProducoesSementes.GetValueOrDefault() > 0 || Motivo.Contains("Produção")) return "PRD";
                else if (CodAgroAtividades.GetValueOrDefault() > 0) return "AgroAtiv";
                else return string.Empty;
            }
        }

        /// <summary>
        /// Follows the same priority as TipoDocumento, but the nota branch keys on NumeroNota
        /// instead of CodNotas, and a final CodProducoes fallback is added. If Motivo contains
        /// "Produção" while CodProducoesSementes is null, the third branch returns "0" and the
        /// later sources are never tried.
        /// </summary>
        public string Documento
        {
            get
            {
                if (NumeroNota > 0) return NumeroNota.ToString();
                else if (CodPacking.GetValueOrDefault() > 0) return CodPacking.GetValueOrDefault().ToString();
                else if (CodProducoesSementes.GetValueOrDefault() > 0 || Motivo.Contains("Produção")) return CodProducoesSementes.GetValueOrDefault().ToString();
                else if (CodAgroAtividades.GetValueOrDefault() > 0) return CodAgroAtividades.GetValueOrDefault().ToString();
                else if (CodProducoes.GetValueOrDefault() > 0) return CodProducoes.GetValueOrDefault().ToString();
                else return string.Empty;
            }
        }

        public decimal EstoqueGeral { get; set; }

        /// <summary>
        /// Builds an HTML fragment with one "&lt;br /&gt;"-terminated line per cost component. Each
        /// line is prefixed (+) or (-) and formatted through FormatHelper.Valor with arguments 2
        /// and 4. A component is printed only when it is strictly positive, and always in the fixed
        /// order below; 0 or negative values are dropped. For example, ValorUnitario 10 and
        /// ValorICM 1.2 give a unit value line followed by an ICMS line.
        /// </summary>
        public string FormacaoCusto
        {
            get
            {
                var formacaoCusto = string.Empty;

                if (EstoqueKardexHistoricoCusto != null)
                {
                    // For a purchase-return nature, the unit value line is replaced by a single
                    // return line showing Custo. That line appears only when
                    // MostrarHistoricoCustoUltimaCompra is true. The remaining component lines are
                    // still appended either way.
                    if (NaturezaOperacaoAtualizarCustosDevolucaoCompra.GetValueOrDefault())
                    {
                        if (MostrarHistoricoCustoUltimaCompra)
                            formacaoCusto = "(+)Devolução: " + FormatHelper.Valor(Custo.GetValueOrDefault(), 2, 4) + "<br />";
                    }
                    else
                    {
                        if (EstoqueKardexHistoricoCusto.ValorUnitario > 0)
                            formacaoCusto += "(+)Valor Unitário: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorUnitario, 2, 4) + "<br />";
                    }

                    if (EstoqueKardexHistoricoCusto.ValorFrete > 0)
                        formacaoCusto += "(+)Valor Frete: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorFrete, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorFreteCTE > 0)
                        formacaoCusto += "(+)Valor Frete CTE: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorFreteCTE, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorIPI > 0)
                        formacaoCusto += "(+)Valor IPI: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorIPI, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorDespesasAcessorias > 0)
                        formacaoCusto += "(+)Valor Despesas Acessórias: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorDespesasAcessorias, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorSubstituicaoTributaria > 0)
                        formacaoCusto += "(+)Valor Substituição Tributária: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorSubstituicaoTributaria, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorFCPST > 0)
                        formacaoCusto += "(+)Valor Fundo Combate Pobreza ST: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorFCPST, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorGuiaFCPST > 0)
                        formacaoCusto += "(+)Valor Fundo Combate Pobreza Guia ST: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorGuiaFCPST, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorGuiaST > 0)
                        formacaoCusto += "(+)Valor Guia ST: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorGuiaST, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorDiferencialAliquota > 0)
                        formacaoCusto += "(+)Valor Diferencial de Alíquota: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorDiferencialAliquota, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.OutrosValoresAdicionais > 0)
                        formacaoCusto += "(+)Outros Valores Adicionais: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.OutrosValoresAdicionais, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorDesconto > 0)
                        formacaoCusto += "(-)Valor Desconto: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorDesconto, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorAbatimento > 0)
                        formacaoCusto += "(-)Valor Abatimento: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorAbatimento, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorICM > 0)
                        formacaoCusto += "(-)Valor ICMS: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorICM, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorPIS > 0)
                        formacaoCusto += "(-)Valor PIS: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorPIS, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorCOFINS > 0)
                        formacaoCusto += "(-)Valor COFINS: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorCOFINS, 2, 4) + "<br />";
                    // Import tax is listed with (+), while COFINS importação and the
                    // import-process discount are listed with (-).
                    if (EstoqueKardexHistoricoCusto.ValorII > 0)
                        formacaoCusto += "(+)Valor Imposto Importação: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorII, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorCOFINSImportacao > 0)
                        formacaoCusto += "(-)Valor COFINS Importação: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorCOFINSImportacao, 2, 4) + "<br />";
                    if (EstoqueKardexHistoricoCusto.ValorDescontoProcessoImportacao > 0)
                        formacaoCusto += "(-)Valor Desconto Processo Importação: " + FormatHelper.Valor(EstoqueKardexHistoricoCusto.ValorDescontoProcessoImportacao, 2, 4) + "<br />";
                }
                // ValorSubstituicaoTributariaDiminuirCusto, ValorSeguro, ValorICMSCTE,
                // ValorICMSSTRetidoCompra and ValorDevolvido never appear in this text. The result
                // is empty when no component qualified.
                return formacaoCusto;
            }
        }

        public decimal ValorCustoMedioDevolucao { get; set; }

    }

}
