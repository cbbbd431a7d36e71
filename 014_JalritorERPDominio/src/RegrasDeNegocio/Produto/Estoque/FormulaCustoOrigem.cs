/*
 * Evaluates cost formulas stored as text against the values of a MV_ProdutoFormulaCustoOrigem. It
 * also tells whether the average origin cost and average commercial origin values must be
 * recorded. A formula is a '|'-separated list of terms, each an operator character followed by a
 * CamposFormulaCusto member name. CalculaValorFormulaCusto maps each term to a property and adds
 * or subtracts it. The two Gravar methods search the nature of operation's commercial formula and
 * the general configuration formulas for the member names as substrings.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;
using System;
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public class FormulaCustoOrigem
    {
        /// <summary>
        /// Context used to read TAB_NaturezaOperacao and ConfGeral.
        /// </summary>
        private DataBaseEntities _db = null;

        /// <summary>
        /// Member names are the tokens written in stored formulas, so renaming one breaks formulas
        /// that use it; Description holds the label for each. The numbers also parse, so a term
        /// such as "+3" means VlrIPI.
        /// </summary>
        public enum CamposFormulaCusto
        {
            [Description("Valor Unitário")]
            VlrUnitario = 0,

            [Description("Valor Frete")]
            VlrFrete = 1,

            [Description("Valor Frete CTE")]
            VlrFreteCTE = 2,

            [Description("Valor IPI")]
            VlrIPI = 3,
            
            [Description("Valor Despesas Acessórias")]
            VlrDespAces = 4,
            
            [Description("Valor Substituição Tributária")]
            VlrST = 5,
            
            [Description("Valor Fundo de Combate a Pobreza ST")]
            VlrFCPST = 6,
            
            [Description("Valor Guia ST")]
            VlrGuiaST = 7,
            
            [Description("Valor Guia FCPST")]
            VlrGuiaFCPST = 8,
            
            [Description("Valor Diferencial de Alíquota")]
            VlrDifAliq = 9,
            
            [Description("Valor Desconto")]
            VlrDesconto = 10,

            [Description("Valor Abatimento")]
            VlrAbatimento = 11,

            [Description("Valor ICMS")]
            VlrICMS = 12,
            
            [Description("Valor PIS")]
            VlrPIS = 13,

            [Description("Valor Cofins")]
            VlrCofins = 14,

            [Description("Valor Cofins Importação")]
            VlrCofinsImp = 15,

            [Description("Valor Desconto Processo Importação")]
            VlrDescProcImp = 16,

            [Description("Outros Valores Adicionais de Compra")]
            OutrosValorAdiComp = 17,

            [Description("Valor Imposto de Importação")]
            VlrII = 18,

            [Description("Valor Seguro")]
            VlrSeguro = 19,

            [Description("Valor Custo Médio Origem")]
            VlrCustoMedioOrigem = 20,

            [Description("Valor Comercial Médio Origem")]
            VlrComercialMedioOrigem = 21,

            [Description("Valor IPI Entrada")]
            VlrIPIEntrada = 22,

            [Description("Valor Substituição Tributária Entrada")]
            VlrSTEntrada = 23,

            [Description("Valor Fundo de Combate a Pobreza ST Entrada")]
            VlrFCPSTEntrada = 24,

            [Description("Valor ICMS Entrada")]
            VlrICMSEntra = 25,

            [Description("Valor PIS Entrada")]
            VlrPISEntrada = 26,

            [Description("Valor Cofins Entrada")]
            VlrCofinsEntrada = 27
        }
        
        /// <summary>
        /// The parameter must be passed, but a null value still makes the class create its own
        /// context.
        /// </summary>
        public FormulaCustoOrigem(DataBaseEntities db)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Calcular o custo medio origem
        /// </summary>
        public decimal CalculaValorFormulaCusto(MV_ProdutoFormulaCustoOrigem formulaCustoOrigem, string formulaCusto)
        {
            // Starts at zero, which is also the result for a null source object, a null or blank
            // formula, or a formula with no recognized terms.
            decimal valorCustoMedioOrigem = 0;

            // These checks guard the whole loop; a null source with a valid formula returns zero
            // rather than throwing.
            if (formulaCustoOrigem != null && !string.IsNullOrWhiteSpace(formulaCusto))
            {
                // Empty entries are dropped, so "||+VlrFrete" has one term, and every remaining
                // term has at least one character.
                string[] listaFormulaCusto = formulaCusto.Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries);

                foreach (var itemFormulaCusto in listaFormulaCusto)
                {
                    // The first character is the operator and the rest is the field name. Example:
                    // "-VlrDesconto" gives operator "-" and field "VlrDesconto"; a one-character
                    // term leaves an empty name that fails to parse and is skipped.
                    string operador = itemFormulaCusto.Substring(0, 1);
                    string campoFormulaCusto = itemFormulaCusto.Substring(1);

                    // Names must match a member exactly, because this TryParse overload is
                    // case-sensitive; unknown names are ignored without error. Numeric text also
                    // parses, including numbers outside the enum.
                    if (Enum.TryParse(campoFormulaCusto, out CamposFormulaCusto campoFormula))
                    {
                        decimal? valor;
                        // Each member maps to one MV_ProdutoFormulaCustoOrigem property; a new
                        // enum member needs a case here, or it falls to default and counts as
                        // zero.
                        switch (campoFormula)
                        {
                            case CamposFormulaCusto.VlrUnitario:
                                valor = formulaCustoOrigem.ValorUnitario;
                                break;
                            case CamposFormulaCusto.VlrFrete:
                                valor = formulaCustoOrigem.ValorFrete;
                                break;
                            case CamposFormulaCusto.VlrFreteCTE:
                                valor = formulaCustoOrigem.ValorFreteCTE;
                                break;
                            case CamposFormulaCusto.VlrIPI:
                                valor = formulaCustoOrigem.ValorIPI;
                                break;
                            case CamposFormulaCusto.VlrDespAces:
                                valor = formulaCustoOrigem.ValorDespesasAcessorias;
                                break;
                            case CamposFormulaCusto.VlrST:
                                valor = formulaCustoOrigem.ValorSubstituicaoTributaria;
                                break;
                            case CamposFormulaCusto.VlrFCPST:
                                valor = formulaCustoOrigem.ValorFCPST;
                                break;
                            case CamposFormulaCusto.VlrGuiaST:
                                valor = formulaCustoOrigem.ValorGuiaST;
                                break; 
                            case CamposFormulaCusto.VlrGuiaFCPST:
                                valor = formulaCustoOrigem.ValorGuiaFCPST;
                                break;
                            case CamposFormulaCusto.VlrDifAliq:
                                valor = formulaCustoOrigem.ValorDiferencialAliquota;
                                break;
                            case CamposFormulaCusto.VlrDesconto:
                                valor = formulaCustoOrigem.ValorDesconto;
                                break;
                            case CamposFormulaCusto.VlrAbatimento:
                                valor = formulaCustoOrigem.ValorAbatimento;
                                break;
                            case CamposFormulaCusto.VlrICMS:
                                valor = formulaCustoOrigem.ValorICM;
                                break;
                            case CamposFormulaCusto.VlrPIS:
                                valor = formulaCustoOrigem.ValorPIS;
                                break;
                            case CamposFormulaCusto.VlrCofins:
                                valor = formulaCustoOrigem.ValorCOFINS;
                                break;
                            case CamposFormulaCusto.VlrCofinsImp:
                                valor = formulaCustoOrigem.ValorCOFINSImportacao;
                                break;
                            case CamposFormulaCusto.VlrDescProcImp:
                                valor = formulaCustoOrigem.ValorDescontoProcessoImportacao;
                                break;
                            case CamposFormulaCusto.OutrosValorAdiComp:
                                valor = formulaCustoOrigem.OutrosValoresAdicionaisCompra;
                                break;
                            case CamposFormulaCusto.VlrII:
                                valor = formulaCustoOrigem.ValorII;
                                break;
                            case CamposFormulaCusto.VlrSeguro:
                                valor = formulaCustoOrigem.ValorSeguro;
                                break;
                            // A formula may reference the stored average origin values themselves,
                            // which is what GravarValorCustoMedioOrigem and
                            // GravarValorMedioComercialOrigem look for.
                            case CamposFormulaCusto.VlrCustoMedioOrigem:
                                valor = formulaCustoOrigem.ValorCustoMedioOrigem;
                                break;
                            case CamposFormulaCusto.VlrComercialMedioOrigem:
                                valor = formulaCustoOrigem.ValorMedioComercialOrigem;
                                break;
                            case CamposFormulaCusto.VlrIPIEntrada:
                                valor = formulaCustoOrigem.ValorIPIEntrada;
                                break;
                            case CamposFormulaCusto.VlrSTEntrada:
                                valor = formulaCustoOrigem.ValorSTEntrada;
                                break;
                            case CamposFormulaCusto.VlrFCPSTEntrada:
                                valor = formulaCustoOrigem.ValorFCPSTEntrada;
                                break;
                            case CamposFormulaCusto.VlrICMSEntra:
                                valor = formulaCustoOrigem.ValorICMEntrada;
                                break;
                            case CamposFormulaCusto.VlrPISEntrada:
                                valor = formulaCustoOrigem.ValorPISEntrada;
                                break;
                            case CamposFormulaCusto.VlrCofinsEntrada:
                                valor = formulaCustoOrigem.ValorCofinsEntrada;
                                break;
                            // Reached for numeric terms that parse to a number with no matching
                            // member; they contribute zero.
                            default:
                                valor = new decimal();
                                break;
                        }

                        // Only "+" adds; any other operator character, not just "-", subtracts.
                        // Example: "+VlrUnitario|+VlrFrete|-VlrDesconto" with 100, 10 and 5 yields
                        // 100 + 10 - 5 = 105. Each nullable value goes through
                        // ConversorHelper.Decimal before the arithmetic.
                        if (operador == "+")
                            valorCustoMedioOrigem += ConversorHelper.Decimal(valor);
                        else
                            valorCustoMedioOrigem -= ConversorHelper.Decimal(valor);
                    }
                }
            }

            // The result can be negative when subtracted terms outweigh added ones.
            return valorCustoMedioOrigem;
        }


        /// <summary>
        /// Verificar se grava o custo médio origem
        /// </summary>
        public bool GravarValorCustoMedioOrigem(int codNaturezaOperacao)
        {
            // Find returns null for an unknown code; the null-conditional check below then falls
            // through to the general configuration.
            TAB_NaturezaOperacao NaturezaOperacao = _db.TAB_NaturezaOperacao.Find(codNaturezaOperacao);
            // Substring search: any occurrence of the member name counts, whatever its operator or
            // position, and the match is case-sensitive. The fallback test groups as (reposition
            // formula contains the name) or (commercial formula contains the name), because &&
            // binds tighter than ||.
            if (!string.IsNullOrEmpty(NaturezaOperacao?.FormulaValorComercial) && NaturezaOperacao.FormulaValorComercial.Contains("VlrCustoMedioOrigem"))
                return true;
            else if (!string.IsNullOrEmpty(_db.ConfGeral.FormulaCustoReposicao) && _db.ConfGeral.FormulaCustoReposicao.Contains("VlrCustoMedioOrigem") || !string.IsNullOrEmpty(_db.ConfGeral.FormulaValorComercial) && _db.ConfGeral.FormulaValorComercial.Contains("VlrCustoMedioOrigem"))
                return true;
            else
                return false;
        }


        /// <summary>
        /// Validar se grava o valor medio origem
        /// </summary>
        public bool GravarValorMedioComercialOrigem(int codNaturezaOperacao)
        {
            // Same lookup order as GravarValorCustoMedioOrigem, searching for
            // VlrComercialMedioOrigem instead; neither name contains the other, so neither method
            // matches the other's token.
            TAB_NaturezaOperacao NaturezaOperacao = _db.TAB_NaturezaOperacao.Find(codNaturezaOperacao);
            // Example: a nature formula of only "+VlrUnitario" fails this test, so the result then
            // depends on ConfGeral's FormulaCustoReposicao or FormulaValorComercial.
            if (!string.IsNullOrEmpty(NaturezaOperacao?.FormulaValorComercial) && NaturezaOperacao.FormulaValorComercial.Contains("VlrComercialMedioOrigem"))
                return true;
            else if (!string.IsNullOrEmpty(_db.ConfGeral.FormulaCustoReposicao) && _db.ConfGeral.FormulaCustoReposicao.Contains("VlrComercialMedioOrigem") || !string.IsNullOrEmpty(_db.ConfGeral.FormulaValorComercial) && _db.ConfGeral.FormulaValorComercial.Contains("VlrComercialMedioOrigem"))
                return true;
            else
                return false;
        }
    }
}
