/*
 * Assembles the T-SQL text for the sales analysis panels and supports the grid that shows their
 * results. RetornaSQLVenda stores the filter objects in fields, then joins four builders in a
 * fixed order: select, from, where, and group with order. Each builder switches on the chosen
 * panel and, for drill-down panels, on the grid level, so a row's code becomes the parent filter
 * one level down. Settings in ConfGeral and the user's employee permissions, loaded once per
 * instance, change several clauses. Period helpers turn a date range into year or yyyyMM integers,
 * header labels and the 24 value slots of a row.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using static Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Enumerados;
using Jalritor.ERP.Dominio.Relatorios.Filtros;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas
{
    /// <summary>
    /// Keeps the filters of the query being built in fields. Each call to RetornaSQLVenda replaces
    /// what the private builders and RetornaFiltrosImpressao read, so one instance handles one
    /// query at a time.
    /// </summary>
    public class Vendas
    {
        #region Variaveis e Propriedades

        /// <summary>
        /// Loaded on first read and then kept for the life of the instance. The permission lookup
        /// therefore runs once, even though both the where clause and the printed filters consult
        /// it.
        /// </summary>
        private MV_PermissaoUsuarioFuncionarios PermissaoFuncionarios
        {
            get
            {
                // If the lookup returns null, the field stays null and the lookup runs again on
                // the next read.
                if (_permissaoFuncionarios == null)
                    _permissaoFuncionarios = new RegrasDeNegocio.Usuario.Permissao(_db).PermissaoFuncionarios(false);

                return _permissaoFuncionarios;
            }
        }

        /// <summary>
        /// Assigned only by RetornaSQLVenda. Until then it is null, and every builder, as well as
        /// RetornaFiltrosImpressao, would throw NullReferenceException on first use.
        /// </summary>
        MV_FiltrosConsultas _filtrosConsultas;

        /// <summary>
        /// Optional. The Produtos panel and the Vendedores panel read it, so for those panels
        /// RetornaSQLVenda must receive a non-null value.
        /// </summary>
        MV_FiltrosEspecificos _filtrosEspecificos;

        /// <summary>
        /// Serves both the permission lookup and ConfGeral, whose settings switch tax columns,
        /// lot-based weights and seller visibility on and off.
        /// </summary>
        DataBaseEntities _db = null;

        MV_PermissaoUsuarioFuncionarios _permissaoFuncionarios = null;

        #endregion

        #region Construtores
        /// <summary>
        /// Uses the caller's context when one is passed, so the report can share it. Otherwise it
        /// creates a new DataBaseEntities for this instance.
        /// </summary>
        public Vendas(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        #endregion

        #region Metodos Publicos

        /// <summary>
        /// Retorna o valor total da coluna selecionada atraves de um indice
        /// </summary>
        /// <param name="dadosPainel">Dados preechidos para retorno da grid</param>
        /// <param name="indiceColuna">Nº da Coluna de referencia</param>
        /// <returns>Decimal</returns>
        public decimal RetornaValorTotalColuna(List<MV_DadosPainel> dadosPainel, int indiceColuna)
        {
            // Stays 0 when indiceColuna is outside 0 to 23, because no case matches.
            decimal retorno = 0;
            // Maps the index onto the fixed period properties P0 to P23, the same slots that
            // PopulaValorPeriodo fills. An empty list sums to 0, while a null list makes Sum throw
            // ArgumentNullException.
            switch (indiceColuna)
            {
                case 0: retorno = dadosPainel.Sum(x => x.P0); break;
                case 1: retorno = dadosPainel.Sum(x => x.P1); break;
                case 2: retorno = dadosPainel.Sum(x => x.P2); break;
                case 3: retorno = dadosPainel.Sum(x => x.P3); break;
                case 4: retorno = dadosPainel.Sum(x => x.P4); break;
                case 5: retorno = dadosPainel.Sum(x => x.P5); break;
                case 6: retorno = dadosPainel.Sum(x => x.P6); break;
                case 7: retorno = dadosPainel.Sum(x => x.P7); break;
                case 8: retorno = dadosPainel.Sum(x => x.P8); break;
                case 9: retorno = dadosPainel.Sum(x => x.P9); break;
                case 10: retorno = dadosPainel.Sum(x => x.P10); break;
                case 11: retorno = dadosPainel.Sum(x => x.P11); break;
                case 12: retorno = dadosPainel.Sum(x => x.P12); break;
                case 13: retorno = dadosPainel.Sum(x => x.P13); break;
                case 14: retorno = dadosPainel.Sum(x => x.P14); break;
                case 15: retorno = dadosPainel.Sum(x => x.P15); break;
                case 16: retorno = dadosPainel.Sum(x => x.P16); break;
                case 17: retorno = dadosPainel.Sum(x => x.P17); break;
                case 18: retorno = dadosPainel.Sum(x => x.P18); break;
                case 19: retorno = dadosPainel.Sum(x => x.P19); break;
                case 20: retorno = dadosPainel.Sum(x => x.P20); break;
                case 21: retorno = dadosPainel.Sum(x => x.P21); break;
                case 22: retorno = dadosPainel.Sum(x => x.P22); break;
                case 23: retorno = dadosPainel.Sum(x => x.P23); break;
            }
            return retorno;
        }

        /// <summary>
        /// Monta uma coleção com a descrição de cada coluna da grid
        /// </summary>
        /// <param name="agrupamento">Anual ou Mensal</param>
        /// <param name="periodos">Lista de periodos que constarão na tela</param>
        /// <returns></returns>
        internal List<string> MontaCabecalhoGrid(Enumerados.Agrupamento agrupamento, List<int> periodos)
        {
            // Holds one label per period, in the order of periodos.
            List<string> retorno = new List<string>();

            for (int i = 0; i < periodos.Count; i++)
            {
                // Any agrupamento other than the three handled values adds no label, so the list
                // comes back empty.
                switch (agrupamento)
                {
                    case Enumerados.Agrupamento.Anual:
                        // Anual periods are plain years, so 2024 is shown as "2024".
                        retorno.Add(periodos[i].ToString());
                        break;

                    case Enumerados.Agrupamento.Mensal:
                    case Enumerados.Agrupamento.ComparativoMensal:
                        // Expects a yyyyMM integer. For 202403, Remove(0, 4) leaves "03", which is
                        // converted to 3 for the month name. Remove(4).Remove(0, 2) cuts "202403"
                        // to "2024" and then to "24", giving the month name followed by "/24".
                        string descricao = string.Format("{0}/{1}", Evvavex.Util.DateHelper.ObterNomeMes(Evvavex.Util.ConversorHelper.Int(periodos[i].ToString().Remove(0, 4)), true), periodos[i].ToString().Remove(4).Remove(0, 2));
                        retorno.Add(descricao);
                        break;
                }
            }

            return retorno;
        }

        /// <summary>
        /// Labels a single period the way the grid does, expecting a year for Anual and a yyyyMM
        /// integer otherwise. An agrupamento outside the three cases returns an empty string.
        /// </summary>
        internal string RetornaPeriodo(Enumerados.Agrupamento agrupamento, int periodo, bool descricaoMes = false)
        {
            string retorno = string.Empty;

            switch (agrupamento)
            {
                case Enumerados.Agrupamento.Anual:
                    retorno = periodo.ToString();
                    break;

                case Enumerados.Agrupamento.Mensal:
                case Enumerados.Agrupamento.ComparativoMensal:
                    if (!descricaoMes)
                    {
                        // Numeric form: 202403 becomes "3/2024". Converting "03" to int drops the
                        // leading zero, while Remove(4) keeps all four digits of the year.
                        retorno = string.Format("{0}/{1}", Evvavex.Util.ConversorHelper.Int(periodo.ToString().Remove(0, 4)), periodo.ToString().Remove(4));
                    }
                    else
                    {
                        // Same label as MontaCabecalhoGrid: the month name from the last two
                        // digits, then the year cut to two digits.
                        retorno = string.Format("{0}/{1}", Evvavex.Util.DateHelper.ObterNomeMes(Evvavex.Util.ConversorHelper.Int(periodo.ToString().Remove(0, 4)), true), periodo.ToString().Remove(4).Remove(0, 2));
                    }
                    break;
            }

            return retorno;
        }

        /// <summary>
        /// Retorna o SQL da vendas
        /// </summary>
        /// <param name="filtrosConsultas">Filtros gerais para o SQL</param>
        /// <param name="filtrosEspecificos">Filtros especificos para a consulta</param>
        /// <returns>String com o script do SQL</returns>
        internal string RetornaSQLVenda(MV_FiltrosConsultas filtrosConsultas, MV_FiltrosEspecificos filtrosEspecificos = null)
        {
            //Filtros
            _filtrosConsultas = filtrosConsultas;

            // May stay null; see the field for the panels that need it. Both fields must be set
            // before the builders run, because the builders take no parameters and read only these
            // fields.
            _filtrosEspecificos = filtrosEspecificos;

            //SQL
            string retorno = string.Empty;

            // Order matters, because every builder continues the text of the one before it. The
            // select part ends with its last column and a newline, and the from part begins with "
            // From".
            retorno += MontaSQLSelect();

            retorno += MontaSQLFrom();

            retorno += MontaSQLWhere();

            // A panel outside the handled cases gets no panel columns from MontaSQLSelect and no
            // group or order clause here.
            retorno += MontaSQLGroupOrderBy();

            return retorno;
        }

        /// <summary>
        /// Retorna os filtros postados na tela
        /// </summary>
        /// <returns>Lista com os filtros</returns>
        public List<Filtro> RetornaFiltrosImpressao()
        {
            // Describes the filters of the last query built by RetornaSQLVenda on this instance,
            // so it must be called after that method.
            List<Filtro> retorno = new List<Filtro>();

            // An entry is added only when its filter is set. Lists are checked for null and
            // emptiness, code strings for emptiness, and numeric codes for values above zero.
            if (!string.IsNullOrEmpty(_filtrosConsultas.CodEmpresas))
                retorno.Add(new Filtro("Empresa(s):", _filtrosConsultas.Empresas));

            // The period is always listed, whatever else is filtered.
            retorno.Add(new Filtro("Período", Evvavex.Util.ConversorHelper.DateNull(_filtrosConsultas.DataInicial.ToString()), Evvavex.Util.ConversorHelper.DateNull(_filtrosConsultas.DataFinal.ToString())));

            if (_filtrosConsultas.CodigosClientes != null && _filtrosConsultas.CodigosClientes.Count > 0)
                retorno.Add(new Filtro("Cliente(s):", string.Join(",", _filtrosConsultas.Clientes)));

            if (_filtrosConsultas.CodClientesSituacao > 0)
                retorno.Add(new Filtro("Situação:", _filtrosConsultas.ClienteSituacao));

            // ClienteTipoPessoa must not be null, since Equals is called on it. "A" adds no entry,
            // "J" prints Jurídica, and any other value prints Física.
            if (!_filtrosConsultas.ClienteTipoPessoa.Equals("A"))
                retorno.Add(new Filtro("Tipo de Pessoa:", _filtrosConsultas.ClienteTipoPessoa.Equals("J") ? "Jurídica" : "Física"));

            if (!string.IsNullOrEmpty(_filtrosConsultas.CodClientesTipologias))
                retorno.Add(new Filtro("Regiões:", _filtrosConsultas.ClientesTopologias));

            if (_filtrosConsultas.CodigosFornecedores != null && _filtrosConsultas.CodigosFornecedores.Count > 0)
                if (_filtrosConsultas.CodigosFornecedores != null && _filtrosConsultas.CodigosFornecedores.Count > 0)
                    retorno.Add(new Filtro("Fornecedor(s):", string.Join(",", _filtrosConsultas.Fornecedores)));

            if (!string.IsNullOrEmpty(_filtrosConsultas.CodProdutosGrupos))
                retorno.Add(new Filtro("Grupo(s):", _filtrosConsultas.ProdutosGrupos));

            if (_filtrosConsultas.CodigosProdutosMarcas != null && _filtrosConsultas.CodigosProdutosMarcas.Count > 0)
                retorno.Add(new Filtro("Marca(s):", string.Join(",", _filtrosConsultas.ProdutosMarcas)));

            if (_filtrosConsultas.CodigosProdutos != null && _filtrosConsultas.CodigosProdutos.Count > 0)
                retorno.Add(new Filtro("Produto(s):", string.Join(",", _filtrosConsultas.Produtos)));

            if (_filtrosConsultas.CodigosComponentes != null && _filtrosConsultas.CodigosComponentes.Count > 0)
                retorno.Add(new Filtro("Componente(s):", string.Join(",", _filtrosConsultas.Componentes)));

            if (_filtrosConsultas.CodCulturas > 0)
                retorno.Add(new Filtro("Cultura:", _filtrosConsultas.Cultura.ToString()));

            // When no employee is chosen and the user is limited to enabled employees, the
            // printout lists the permitted employees. This is the same list MontaSQLWhere
            // restricts to when no employee list was posted.
            if (!string.IsNullOrEmpty(_filtrosConsultas.CodFuncionarios))
                retorno.Add(new Filtro("Vendedor:", _filtrosConsultas.Funcionarios));
            else if (PermissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                retorno.Add(new Filtro("Vendedor:", string.Join(",", PermissaoFuncionarios.DescricaoFuncionarios)));

            if (!string.IsNullOrEmpty(_filtrosConsultas.Gerentes))
                retorno.Add(new Filtro("Gerente(s):", _filtrosConsultas.Gerentes));

            // Prints the raw code string, unlike most entries, which show descriptions.
            if (!string.IsNullOrEmpty(_filtrosConsultas.CodVendedoresAuxiliares))
                retorno.Add(new Filtro("Vendedor Auxiliar:", _filtrosConsultas.CodVendedoresAuxiliares));

            if (_filtrosConsultas.CodClientesAtividadeFiscal > 0)
                retorno.Add(new Filtro("Atividade Fiscal:", _filtrosConsultas.ClienteAtividadeFiscal.ToString()));

            return retorno;
        }
        #endregion

        #region Metodos Privados

        /// <summary>
        /// Doubles each single quote so a value can sit inside a T-SQL string literal; for example,
        /// d'Agua becomes d''Agua. Null passes through as null, which string concatenation then
        /// renders as empty text.
        /// </summary>
        private static string EscaparAspas(string valor)
        {
            return valor == null ? null : valor.Replace("'", "''");
        }

        /// <summary>
        /// Normalises a comma-separated code list before it goes into an IN clause, so " 1, 2,,3 "
        /// becomes "1,2,3". Each entry is trimmed and empty entries are dropped. Every remaining
        /// entry is parsed as a long with invariant culture, so a non-numeric entry throws
        /// FormatException and a value beyond the long range throws OverflowException.
        /// </summary>
        private static string ListaCodigos(string codigos)
        {
            return string.Join(",", codigos.Split(',')
                                           .Select(x => x.Trim())
                                           .Where(x => x.Length > 0)
                                           .Select(x => long.Parse(x, NumberStyles.Integer, CultureInfo.InvariantCulture)));
        }

        /// <summary>
        /// Produces the day-first text that CONVERT style 103 reads. Invariant culture keeps "/"
        /// and ":" as literal separators, so 5 March 2024 14:30 becomes "05/03/2024 14:30:00".
        /// </summary>
        private static string FormataDataSQL(DateTime data)
        {
            return data.ToString("dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Builds the select list in three parts: the panel's own columns, the measured value with
        /// its returns, and the period and cost columns. Commas are placed so that each panel's
        /// columns end with one and the measurement part ends without one.
        /// </summary>
        private string MontaSQLSelect()
        {
            string retorno = string.Empty;

            //Monta Select do Painel selecionado
            switch (_filtrosConsultas.PainelTela)
            {
                // Every panel method returns columns ending in a comma, so the measurement columns
                // can follow directly.
                case PainelTela.Atividades:
                    retorno = MontaSQLSelectAtividades();
                    break;
                case PainelTela.Cidades:
                    retorno = MontaSQLSelectCidades();
                    break;
                case PainelTela.Clientes:
                    retorno = MontaSQLSelectClientes();
                    break;
                case PainelTela.Empresas:
                    retorno = MontaSQLSelectEmpresas();
                    break;
                case PainelTela.Grafico:
                    retorno = MontaSQLSelectGrafico();
                    break;
                case PainelTela.Mapa:
                    retorno = MontaSQLSelectMapa();
                    break;
                case PainelTela.Marcas:
                    retorno = MontaSQLSelectMarcas();
                    break;
                case PainelTela.Produtos:
                    retorno = MontaSQLSelectProdutos();
                    break;
                case PainelTela.Similaridade:
                    retorno = MontaSQLSelectSimilaridades();
                    break;
                case PainelTela.Vendedores:
                    retorno = MontaSQLSelectVendedores();
                    break;
                case PainelTela.CategoriasProdutos:
                    retorno = MontaSQLSelectCategoriasProdutos();
                    break;
            }

            //Monta Select com base nos campos Controlados
            if (_filtrosConsultas.AnaliseProdutos == AnaliseProdutos.Valor)
            {
                // In Valor analysis, both sums come straight from the money columns of V_Notas,
                // followed by the tax and discount columns. The chain goes on to Quantidade, and
                // any other analysis falls back to weight, gross or net according to TipoPeso. In
                // every branch, sales go to Valor and returns go to ValorDevolucao.
                retorno += " SUM(nt.Valor) as Valor, " + Environment.NewLine;

                retorno += " SUM(nt.ValorDevolucao) as ValorDevolucao, ";

                //Considerar Impostos para Soma
                if (Evvavex.Util.ConversorHelper.Bool(_db.ConfGeral.ConsiderarImpostosRelatorios))
                {
                    // CamposImpostosRelatorios is a pipe-separated list of nt column names, and
                    // only a ConsiderarImpostosRelatorios setting that converts to true reads it.
                    // For example, "ValorICM|ValorPis" yields SUM(nt.ValorICM) as ValorICM and
                    // SUM(nt.ValorPis) as ValorPis. Blank entries, such as the one after a
                    // trailing pipe, are skipped.
                    string[] camposImpostosRelatorios = _db.ConfGeral.CamposImpostosRelatorios.Split('|');

                    foreach (string nomeCampo in camposImpostosRelatorios)
                    {
                        if (!string.IsNullOrWhiteSpace(nomeCampo))
                        {
                            // The alias equals the column name, so each total comes back under its
                            // configured name.
                            retorno += string.Format(" SUM(nt.{0}) as {0}, ", nomeCampo);
                        }
                    }
                    // Adds zero-valued columns for the fixed tax names missing from the list, so
                    // the result always carries all eleven whatever the configuration. After that,
                    // the discount column is always present: summed with nulls counted as 0 when
                    // ConsiderarDescontoFinanceiro is set, and a constant 0.00 otherwise.
                    retorno += CarregaCamposImpostosFantantes(camposImpostosRelatorios);
                }

                //Valor de Desconto dos Documentos Não Cancelados
                if (_filtrosConsultas.ConsiderarDescontoFinanceiro)
                    retorno += " SUM(isnull(nt.ValorTotalDescontoFinanceiro, 0)) as ValorTotalDescontoFinanceiro ";
                else
                    retorno += " 0.00 as ValorTotalDescontoFinanceiro ";
            }
            else if (_filtrosConsultas.AnaliseProdutos == AnaliseProdutos.Quantidade)
            {
                // DevolucaoNotaOrigem splits each line. A value of 0 counts its QuantidadeLiquida
                // as a sale in Valor, and any other value counts it as a return in ValorDevolucao.
                retorno += " Sum(Case nt.DevolucaoNotaOrigem When 0 Then nt.QuantidadeLiquida Else 0 End) as Valor, " + Environment.NewLine;

                retorno += " Sum(Case nt.DevolucaoNotaOrigem When 0 Then 0 Else nt.QuantidadeLiquida End) as ValorDevolucao ";
            }
            else if (_filtrosConsultas.TipoPeso == TipoPeso.PesoBruto)
            {
                // With lot-based weights, the item weights come from the itpeso view. MontaSQLFrom
                // joins that view whenever this setting is on and the analysis is by weight.
                if (_db.ConfGeral.CalcularPesoPorLote.GetValueOrDefault())
                {
                    retorno += " Sum(Case nt.DevolucaoNotaOrigem When 0 Then itpeso.PesoBruto Else 0 End) as Valor, " + Environment.NewLine;

                    retorno += " Sum(Case nt.DevolucaoNotaOrigem When 0 Then 0 Else itpeso.PesoBruto End) as ValorDevolucao ";
                }
                else
                {
                    // Without lots, weight is quantity times the product's gross weight, and a
                    // weight of 0 counts as 1. So 10 units at 2.5 give 25, while 10 units of a
                    // product with no weight give 10.
                    retorno += " Sum(Case nt.DevolucaoNotaOrigem When 0 Then nt.QuantidadeLiquida Else 0 End * " + Environment.NewLine;
                    retorno += " Case nt.PesoBrutoProduto When 0 Then 1 Else nt.PesoBrutoProduto End) as Valor, " + Environment.NewLine;

                    retorno += " Sum(Case nt.DevolucaoNotaOrigem When 0 Then 0 Else nt.QuantidadeLiquida End * " + Environment.NewLine;
                    retorno += "     Case nt.PesoBrutoProduto When 0 Then 1 Else nt.PesoBrutoProduto End) as ValorDevolucao ";
                }
            }
            else
            {
                // Net-weight branch, reached for any analysis other than Valor and Quantidade when
                // TipoPeso is not PesoBruto. It mirrors the gross branch using the net columns,
                // again treating a product weight of 0 as 1.
                if (_db.ConfGeral.CalcularPesoPorLote.GetValueOrDefault())
                {
                    retorno += " Sum(Case nt.DevolucaoNotaOrigem When 0 Then itpeso.PesoLiquido Else 0 End) as Valor, " + Environment.NewLine;

                    retorno += " Sum(Case nt.DevolucaoNotaOrigem When 0 Then 0 Else itpeso.PesoLiquido End) as ValorDevolucao ";
                }
                else
                {
                    retorno += " Sum(Case nt.DevolucaoNotaOrigem When 0 Then nt.QuantidadeLiquida Else 0 End * " + Environment.NewLine;
                    retorno += " Case nt.PesoLiquidoProduto When 0 Then 1 Else nt.PesoLiquidoProduto End) as Valor, " + Environment.NewLine;

                    retorno += " Sum(Case nt.DevolucaoNotaOrigem When 0 Then 0 Else nt.QuantidadeLiquida End * " + Environment.NewLine;
                    retorno += "     Case nt.PesoLiquidoProduto When 0 Then 1 Else nt.PesoLiquidoProduto End) as ValorDevolucao ";
                }
            }

            //Monta campos de comparação
            switch (_filtrosConsultas.PainelTela)
            {
                // Grafico adds Ano and, for Mensal and ComparativoMensal, Mes. Each begins with a
                // comma, because the measurement part ends without one.
                case PainelTela.Grafico:
                    retorno += ", YEAR(nt.DataEmissao) as Ano " + Environment.NewLine;

                    if (_filtrosConsultas.Agrupamento == Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Agrupamento.ComparativoMensal)
                        retorno += ", MONTH(nt.dataEmissao) as Mes " + Environment.NewLine;
                    break;
                // Mapa and Vendedores add no columns here, so their select list ends with the
                // measurement columns.
                case PainelTela.Mapa:
                case PainelTela.Vendedores:
                    break;
                // Every other panel gets Ano, Mes for monthly groupings, and the two cost totals.
                default:
                    retorno += ", YEAR(nt.DataEmissao) as Ano, " + Environment.NewLine;

                    if (_filtrosConsultas.Agrupamento == Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Agrupamento.ComparativoMensal)
                        retorno += " MONTH(nt.dataEmissao) as Mes, " + Environment.NewLine;

                    // CustoMedioNota sums the note's average cost. Any other TipoCusto sums
                    // ValorMedioComercial under the same aliases, so readers always find
                    // TotalCustoMedio and TotalCustoMedioDevolucao.
                    if (_filtrosConsultas.TipoCusto == TipoCusto.CustoMedioNota)
                    {
                        retorno += " Sum(nt.CustoMedio) as TotalCustoMedio, " + Environment.NewLine;
                        retorno += " Sum(nt.CustoMedioDevolucao) as TotalCustoMedioDevolucao ";
                    }
                    else
                    {
                        retorno += " Sum(nt.ValorMedioComercial) as TotalCustoMedio, " + Environment.NewLine;
                        retorno += " Sum(nt.ValorMedioComercialDevolucao) as TotalCustoMedioDevolucao ";
                    }
                    break;
            }

            // The trailing newline separates the select list from the From clause that
            // MontaSQLFrom appends.
            return retorno + Environment.NewLine;
        }

        /// <summary>
        /// Returns one "0.0 as Name, " for each of the eleven fixed tax columns whose name is not
        /// in the configured list. Matching is exact and case-sensitive, so "ValorICM" in the list
        /// suppresses its placeholder but "valoricm" does not.
        /// </summary>
        private string CarregaCamposImpostosFantantes(string[] camposImpostosRelatorios)
        {
            string retorno = string.Empty;

            if (!camposImpostosRelatorios.Where(x => x.Equals("ValorICM")).Any())
                retorno += " 0.0 as ValorICM, ";

            if (!camposImpostosRelatorios.Where(x => x.Equals("ValorICMSSN")).Any())
                retorno += " 0.0 as ValorICMSSN, ";

            if (!camposImpostosRelatorios.Where(x => x.Equals("ValorPis")).Any())
                retorno += " 0.0 as ValorPis, ";

            if (!camposImpostosRelatorios.Where(x => x.Equals("ValorCofins")).Any())
                retorno += " 0.0 as ValorCofins, ";

            if (!camposImpostosRelatorios.Where(x => x.Equals("ValorISSQN")).Any())
                retorno += " 0.0 as ValorISSQN, ";

            if (!camposImpostosRelatorios.Where(x => x.Equals("ValorIRRF")).Any())
                retorno += " 0.0 as ValorIRRF, ";

            if (!camposImpostosRelatorios.Where(x => x.Equals("ValorINSS")).Any())
                retorno += " 0.0 as ValorINSS, ";

            if (!camposImpostosRelatorios.Where(x => x.Equals("ValorCSLL")).Any())
                retorno += " 0.0 as ValorCSLL, ";

            if (!camposImpostosRelatorios.Where(x => x.Equals("ValorDiferencialAliquota")).Any())
                retorno += " 0.0 as ValorDiferencialAliquota, ";

            if (!camposImpostosRelatorios.Where(x => x.Equals("ValorFCP")).Any())
                retorno += " 0.0 as ValorFCP, ";

            if (!camposImpostosRelatorios.Where(x => x.Equals("ValorFCPICMS")).Any())
                retorno += " 0.0 as ValorFCPICMS, ";

            return retorno;
        }

        /// <summary>
        /// Builds the From clause: V_Notas as nt, plus the joins that the select and where parts
        /// reference for the current panel and settings. The aliases itpeso, ati, cat, vend and
        /// cliAux exist only under the conditions checked below, and the other builders rely on
        /// that.
        /// </summary>
        private string MontaSQLFrom()
        {
            string retorno = string.Empty;

            // V_Notas supplies the note lines that every sum reads. Its CodNotasItens links each
            // line to the lot weight view.
            retorno += " From V_Notas nt " + Environment.NewLine;

            //Obter Campos para calculo peso atraves do Lote
            if (_db.ConfGeral.CalcularPesoPorLote.GetValueOrDefault() && ((_filtrosConsultas.AnaliseProdutos != AnaliseProdutos.Valor && _filtrosConsultas.AnaliseProdutos != AnaliseProdutos.Quantidade)
                                                                      || (_filtrosConsultas.PainelTela != PainelTela.Grafico
                                                                      && _filtrosConsultas.PainelTela != PainelTela.Mapa)))
            {
                // Joined when lot weights are enabled and either the analysis is by weight, whose
                // columns read itpeso, or the panel is neither Grafico nor Mapa. Because it is an
                // inner join, note lines without a row in the view are left out of the totals.
                retorno += " Inner Join VIEW_NotasItensPesos itPeso on itPeso.CodNotasItens = nt.CodNotasItens " + Environment.NewLine;


                // When lot details are kept per company, the weight row must also belong to the
                // note's company, so each item matches only its own company's row.
                if (_db.ConfGeral.ControlarProdutosLotesDetalhesEmpresas == 1)
                    retorno += " And itPeso.CodEmpresas = nt.CodEmpresas " + Environment.NewLine;
            }

            // Client, product and note-city joins are present on every panel, because the where
            // clause can filter on cli, prod and cidnt regardless of panel.
            retorno += " Inner Join TAB_Clientes cli on cli.Cod = nt.CodClientes " + Environment.NewLine;

            retorno += " Inner Join TAB_Produtos prod on prod.Cod = nt.CodProdutos " + Environment.NewLine;

            // An outer join, so products without a brand still count. mar then yields nulls, which
            // the Marcas panel maps to the -1 row.
            retorno += " Left Outer Join TAB_ProdutosMarcas mar on prod.CodProdutosMarcas = mar.Cod " + Environment.NewLine;

            retorno += " Inner Join TAB_Cidades cidnt on cidnt.Cod = nt.CodCidades " + Environment.NewLine;

            // The seller alias vend is joined on every panel except CategoriasProdutos, which
            // joins categories instead. That is why the tipologia filter in MontaSQLWhere leaves
            // vend out for that panel. ati exists only on the Atividades panel.
            switch (_filtrosConsultas.PainelTela)
            {
                case PainelTela.Atividades:
                    retorno += " Left Outer Join TAB_Funcionarios vend on vend.Cod = nt.CodVendedor " + Environment.NewLine;
                    retorno += " Left Outer Join TAB_ClientesAtividades ati on ati.Cod = cli.CodAtividades " + Environment.NewLine;
                    break;
                case PainelTela.CategoriasProdutos:
                    retorno += " Left Outer Join TAB_Categorias cat on prod.codCategorias = cat.Cod " + Environment.NewLine;
                    break;
                default:
                    retorno += " Left Outer Join TAB_Funcionarios vend on vend.Cod = nt.CodVendedor " + Environment.NewLine;
                    break;
            }

            // cliAux exists only on the Cidades and Clientes panels with grouping by economic
            // group. The GrupoEconomico grid level of those panels always reads cliAux, so it
            // needs this flag set.
            if (_filtrosConsultas.AgruparClientesGrupoEconomico
                && (_filtrosConsultas.PainelTela == PainelTela.Cidades || _filtrosConsultas.PainelTela == PainelTela.Clientes))
            {
                // For each note line, fetches the head of its client's economic group: its code,
                // name, city and state. OUTER APPLY keeps the line even when no client row is
                // found, leaving the cliAux columns null, and TOP 1 limits the result to one row.
                retorno += " OUTER APPLY ( " + Environment.NewLine;
                retorno += "    SELECT TOP 1 oa.Cod, " + Environment.NewLine;
                retorno += "                 oa.Descricao, " + Environment.NewLine;
                retorno += "                 oaCid.Cod as CodCidades, " + Environment.NewLine;
                retorno += "                 oaCid.Descricao as Cidade, " + Environment.NewLine;
                retorno += "                 oaCid.Estado, " + Environment.NewLine;
                // GrupoEconomico is 1 when at least one client names this client as its group
                // head, and 0 otherwise.
                retorno += "                 ISNULL((SELECT TOP 1 1 " + Environment.NewLine;
                retorno += "                         FROM TAB_Clientes clige " + Environment.NewLine;
                retorno += "                         WHERE clige.CodClientesGrupoEconomico = oa.Cod " + Environment.NewLine;
                retorno += "                        ), 0) as GrupoEconomico " + Environment.NewLine;
                retorno += "    FROM TAB_Clientes oa " + Environment.NewLine;
                retorno += "    INNER JOIN TAB_Cidades oaCid ON oaCid.Cod = oa.CodCidades " + Environment.NewLine;
                // The CASE picks the group head when CodClientesGrupoEconomico is above 0 and the
                // client itself otherwise, so clients outside any group resolve to themselves.
                retorno += "    WHERE oa.Cod = CASE WHEN ISNULL(cli.CodClientesGrupoEconomico, 0) > 0 " + Environment.NewLine;
                retorno += "                        THEN cli.CodClientesGrupoEconomico " + Environment.NewLine;
                retorno += "                        ELSE cli.Cod END " + Environment.NewLine;
                retorno += " ) cliAux " + Environment.NewLine;
            }

            return retorno;
        }

        /// <summary>
        /// Builds the Where clause in a fixed order. Panel conditions narrowing to the expanded row
        /// come first. Then come user product groups and the document type: sales, services and,
        /// when ConsiderarDevolucoes is set, return lines with DevolucaoNotaOrigem = 1 and tipo =
        /// 0. After those come the user's nature fragment, the period, companies, managers, blocked
        /// and chosen employees, and the client and product filters.
        /// </summary>
        private string MontaSQLWhere()
        {
            string retorno = string.Empty;

            // Starting with 1 = 1 lets every later condition begin with And, whether or not an
            // earlier one was added. FiltroNaturezasUsuario and FiltroEmpresasUsuario are appended
            // verbatim, the second right after " And ", so each must be complete SQL. CodGerentes
            // and the client, supplier, product, component, brand and category code lists must not
            // be null, because their Count is read unconditionally.
            retorno += " Where 1 = 1 " + Environment.NewLine;

            // Empresas, Grafico, Mapa and Vendedores add no panel condition.
            switch (_filtrosConsultas.PainelTela)
            {
                case PainelTela.Atividades:
                    retorno += MontaSQLWhereAtividades();
                    break;
                case PainelTela.Cidades:
                    retorno += MontaSQLWhereCidades();
                    break;
                case PainelTela.Clientes:
                    retorno += MontaSQLWhereClientes();
                    break;
                case PainelTela.Marcas:
                    retorno += MontaSQLWhereMarcas();
                    break;
                case PainelTela.Produtos:
                    retorno += MontaSQLWhereProdutos();
                    break;
                case PainelTela.Similaridade:
                    retorno += MontaSQLWhereSimilaridades();
                    break;
                case PainelTela.CategoriasProdutos:
                    retorno += MontaSQLWhereCategorias();
                    break;
            }

            //Verifica se é para considerar apenas os grupos de produtos do usuário
            if (_filtrosConsultas.MostrarVendasGruposProdutosUsuarioAcesso && _filtrosConsultas.CodUsuarioFuncionario > 0)
            {
                // Restricts products to the groups linked to the user's employee record. It
                // applies only when the option is on and an employee code above zero is known.
                retorno += " And prod.CodProdutosGrupos in "
                            + "(Select fg.CodProdutosGrupos From TAB_FuncionariosProdutosGrupos fg "
                            + "Where fg.CodFuncionarios = " + _filtrosConsultas.CodUsuarioFuncionario + ") ";
            }

            //Considerar Devolução do Documento
            if (_filtrosConsultas.ConsiderarDevolucoes)
                retorno += " And (nt.VendaMercadorias = 1 Or nt.PrestacaoServicos = 1 Or (nt.DevolucaoNotaOrigem=1 And nt.tipo=0)) " + Environment.NewLine;
            else
                retorno += " And (nt.VendaMercadorias = 1 Or nt.PrestacaoServicos = 1) " + Environment.NewLine;

            //Naturezas do Usuario
            if (!string.IsNullOrEmpty(_filtrosConsultas.FiltroNaturezasUsuario))
                retorno += _filtrosConsultas.FiltroNaturezasUsuario + Environment.NewLine;

            //Periodo            
            if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.ComparativoMensal && _filtrosConsultas.PainelTela != Enumerados.PainelTela.Mapa)
            {
                // Comparative monthly mode, except on the Mapa panel, reads two windows: the
                // chosen dates, and the same days and months in AnoComparacao.
                DateTime dataInicial = Evvavex.Util.ConversorHelper.Date(_filtrosConsultas.DataInicial);
                DateTime dataFinal = Evvavex.Util.ConversorHelper.Date(_filtrosConsultas.DataFinal);

                string dataInicialAnoComparativa = string.Empty;
                // 29 February has no counterpart in a non-leap comparison year, so that day
                // becomes 28. A start of 29/2/2024 with AnoComparacao 2023 gives "28/2/2023".
                if (dataInicial.Day == 29 && (dataInicial.Month == 2) && !DateTime.IsLeapYear(_filtrosConsultas.AnoComparacao))
                    dataInicialAnoComparativa = (dataInicial.Day - 1).ToString();
                else
                    dataInicialAnoComparativa = dataInicial.Day.ToString();

                dataInicialAnoComparativa += string.Format("/{0}/{1}", dataInicial.Month, _filtrosConsultas.AnoComparacao);

                string dataFinalAnoComparativa = string.Empty;
                // Same adjustment for the end date.
                if (dataFinal.Day == 29 && (dataFinal.Month == 2) && !DateTime.IsLeapYear(_filtrosConsultas.AnoComparacao))
                    dataFinalAnoComparativa = (dataFinal.Day - 1).ToString();
                else
                    dataFinalAnoComparativa = dataFinal.Day.ToString();

                dataFinalAnoComparativa += string.Format("/{0}/{1}", dataFinal.Month, _filtrosConsultas.AnoComparacao);

                // The chosen window keeps the time of day of both converted dates through
                // FormataDataSQL. The comparison window is built from day, month and year only.
                retorno += " And ((nt.dataemissao >= Convert(datetime, '" + FormataDataSQL(dataInicial) + "', 103) " + Environment.NewLine;
                retorno += "       And nt.dataemissao <= Convert(datetime, '" + FormataDataSQL(dataFinal) + "', 103)) " + Environment.NewLine;
                // OR joins the two windows, so a note in either range counts, and the Ano column
                // in the select keeps their totals apart.
                retorno += "     Or (nt.dataemissao >= Convert(datetime, '" + dataInicialAnoComparativa + "', 103) " + Environment.NewLine;
                retorno += "         And nt.dataemissao <= Convert(datetime, '" + dataFinalAnoComparativa + "', 103))) " + Environment.NewLine;
            }
            else
            {
                // Outside comparative mode, and on the Mapa panel in any mode, a single inclusive
                // range from DataInicial to DataFinal applies.
                retorno += " And nt.dataEmissao >= Convert(datetime,'" + FormataDataSQL(Evvavex.Util.ConversorHelper.Date(_filtrosConsultas.DataInicial)) + "',103) " + Environment.NewLine;
                retorno += " And nt.dataEmissao <= Convert(datetime,'" + FormataDataSQL(Evvavex.Util.ConversorHelper.Date(_filtrosConsultas.DataFinal)) + "',103) " + Environment.NewLine;
            }

            //Empresa
            if (!string.IsNullOrEmpty(_filtrosConsultas.CodEmpresas))
                retorno += " And nt.codEmpresas in (" + ListaCodigos(_filtrosConsultas.CodEmpresas) + ")" + Environment.NewLine;
            else
                retorno += " And " + _filtrosConsultas.FiltroEmpresasUsuario;

            //Gerente do Representante
            if (_filtrosConsultas.CodGerentes.Count > 0)
                retorno += " And nt.CodVendedor in (Select Cod from TAB_Funcionarios where CodFuncionarios in (" + string.Join(",", _filtrosConsultas.CodGerentes) + ")) " + Environment.NewLine;

            /// <summary>
            /// Bloquear N Visualizar Venda Funcionario, se inserido aqui a query irá retornar 0 nos select's anteriores. E EXISTEM FILTROS FIXOS!
            /// </summary>
            if (PermissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios)
                retorno += " And nt.CodVendedor not in (" + string.Join(",", PermissaoFuncionarios.CodFuncionarios) + ") " + Environment.NewLine;

            //tratamento para funcionarios
            if (_filtrosConsultas.PainelTela != Enumerados.PainelTela.Vendedores || (_filtrosConsultas.PainelTela == Enumerados.PainelTela.Vendedores && _filtrosEspecificos.FiltrarVendedorFuncionario))
            {
                // Reached on every panel except Vendedores, where it runs only when
                // FiltrarVendedorFuncionario is set, so _filtrosEspecificos is read only for that
                // panel. The flag records whether any employee list was posted.
                bool foiPost = false;

                //Funcionario
                if (!string.IsNullOrEmpty(_filtrosConsultas.CodFuncionarios))
                {
                    retorno += " And nt.CodVendedor in (" + ListaCodigos(_filtrosConsultas.CodFuncionarios) + ") " + Environment.NewLine;
                    foiPost = true;
                }

                //Vendedores Representantes ( Apenas Gerentes )
                if (!string.IsNullOrEmpty(_filtrosConsultas.CodVendedores))
                {
                    // When both lists are posted, each adds its own IN clause, so a note's seller
                    // must appear in both.
                    retorno += " And nt.CodVendedor in (" + ListaCodigos(_filtrosConsultas.CodVendedores) + ") " + Environment.NewLine;
                    foiPost = true;
                }

                // Without a posted list, a user limited to enabled employees still sees only notes
                // from those employees.
                if (!foiPost)
                {
                    //Se não ouve post e for permitido somente funcionarios habilitados ... tratar:
                    if (PermissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                        retorno += " And nt.CodVendedor in (" + string.Join(",", PermissaoFuncionarios.CodFuncionarios) + ") " + Environment.NewLine;
                }
            }
            else if (_filtrosConsultas.PainelTela == PainelTela.Vendedores && _filtrosEspecificos.FiltrarVendedorFuncionario == false)
            {
                //deve verificar se as configurações não apertam para mostrar os vendedores dos funcionarios que ele tem acesso, e se ele NÃO LIBERA GERAL
                byte mostrarVendasFuncionarios = Evvavex.Util.ConversorHelper.Byte(_db.ConfGeral.MostrarPercentualRepresentatividadeVendedorFaturamento);
                // On the Vendedores panel without employee filtering, a setting value of 2 limits
                // the ranking to the user's permitted employees, and only when the permission is
                // DeFuncionariosHabilitados. Any other value adds no seller restriction here.
                if (mostrarVendasFuncionarios == 2) //Vendedores dos funcionarios que ele tem acesso
                    if (PermissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                        retorno += " And nt.CodVendedor in (" + string.Join(",", PermissaoFuncionarios.CodFuncionarios) + ") " + Environment.NewLine;
            }

            //Vendedor Auxiliar
            if (!string.IsNullOrEmpty(_filtrosConsultas.CodVendedoresAuxiliares))
                retorno += " And nt.CodVendedorAuxiliar IN ( " + ListaCodigos(_filtrosConsultas.CodVendedoresAuxiliares) + ")";

            //Situacao Cliente
            if (_filtrosConsultas.CodClientesSituacao > 0)
                retorno += " And cli.CodClientesSituacao = " + _filtrosConsultas.CodClientesSituacao + Environment.NewLine;

            //Atividade Fiscal
            if (_filtrosConsultas.CodClientesAtividadeFiscal > 0)
                retorno += " And cli.CodClientesAtividadeFiscal = " + _filtrosConsultas.CodClientesAtividadeFiscal + Environment.NewLine;

            //Cultura
            if (_filtrosConsultas.CodCulturas > 0)
                retorno += " And nt.CodCulturas = " + _filtrosConsultas.CodCulturas + Environment.NewLine;

            //Tipologias
            if (!string.IsNullOrEmpty(_filtrosConsultas.CodClientesTipologias))
            {
                // A note qualifies when the client, the note's city or, where joined, the seller
                // has one of the chosen tipologias. The normalised list is built once and reused
                // in each IN clause.
                string codTipologias = ListaCodigos(_filtrosConsultas.CodClientesTipologias);
                retorno += " And (cli.CodTipologia in (" + codTipologias + ") or cidnt.CodTipologia in (" + codTipologias + ")";
                // vend is not joined on the CategoriasProdutos panel, so the seller's tipologia is
                // left out there.
                if (_filtrosConsultas.PainelTela != Enumerados.PainelTela.CategoriasProdutos)
                    retorno += " or vend.CodTipologia in (" + codTipologias + ")";
                retorno += ") " + Environment.NewLine;
            }

            //Clientes
            if (_filtrosConsultas.CodigosClientes.Count > 0)
                retorno += " And cli.Cod in (" + string.Join(",", _filtrosConsultas.CodigosClientes) + ")" + Environment.NewLine;

            //Fornecedores
            if (_filtrosConsultas.CodigosFornecedores.Count > 0)
                retorno += " And Exists (Select 1 From TAB_ProdutosFornecedores pfor "
                            + "Where pfor.CodClientes in (" + string.Join(",", _filtrosConsultas.CodigosFornecedores) + ") "
                            + "And pfor.CodProdutos = prod.Cod)" + Environment.NewLine;

            //Produtos
            if (_filtrosConsultas.CodigosProdutos.Count > 0)
                retorno += string.Format(" AND ( prod.Cod IN ({0}) OR nt.CodProdutosKitPai IN ({0})) {1} ", string.Join(",", _filtrosConsultas.CodigosProdutos), Environment.NewLine);

            //Componente or Produtos
            if (_filtrosConsultas.CodigosComponentes.Count() > 0
                && (_filtrosConsultas.PainelTela == Enumerados.PainelTela.Atividades
                    || _filtrosConsultas.PainelTela == Enumerados.PainelTela.Cidades
                    || _filtrosConsultas.PainelTela == Enumerados.PainelTela.Clientes
                    || _filtrosConsultas.PainelTela == Enumerados.PainelTela.Marcas
                    || _filtrosConsultas.PainelTela == Enumerados.PainelTela.Produtos))
            {
                // Applies only on the Atividades, Cidades, Clientes, Marcas and Produtos panels. A
                // product qualifies when any of its formulations contains one of the chosen
                // components.
                string codComponentes = string.Join(",", _filtrosConsultas.CodigosComponentes);

                retorno += " And prod.Cod In(Select CodProdutos From TAB_ProdutosFormulacoesComponentes Where CodComponentes In(" + codComponentes + ")) ";
            }

            //Marcas
            if (_filtrosConsultas.CodigosProdutosMarcas.Count > 0)
                retorno += " And mar.Cod in (" + string.Join(",", _filtrosConsultas.CodigosProdutosMarcas) + ") " + Environment.NewLine;

            //Grupos de Produtos
            if (!string.IsNullOrEmpty(_filtrosConsultas.CodProdutosGrupos))
                retorno += " And prod.CodProdutosGrupos in (" + ListaCodigos(_filtrosConsultas.CodProdutosGrupos) + ") " + Environment.NewLine;

            //Categorias de Clientes
            if (_filtrosConsultas.CodClientesCategorias.Count > 0)
                retorno += " And cli.CodClientesCategoria in (" + string.Join(", ", _filtrosConsultas.CodClientesCategorias) + ")" + Environment.NewLine;

            //Categorias de Produtos
            if (_filtrosConsultas.CodProdutosCategorias.Count > 0)
                retorno += " And prod.CodCategorias in (" + string.Join(", ", _filtrosConsultas.CodProdutosCategorias) + ")" + Environment.NewLine;

            // "F" keeps TipoPessoa 0 and "J" keeps TipoPessoa 1; any other value, including null,
            // adds no condition.
            switch (_filtrosConsultas.ClienteTipoPessoa)
            {
                case "F":
                    retorno += " And cli.TipoPessoa = 0 " + Environment.NewLine;
                    break;

                case "J":
                    retorno += " And cli.TipoPessoa = 1 " + Environment.NewLine;
                    break;
                default:
                    break;
            }

            return retorno;
        }

        /// <summary>
        /// Chooses the group and order clause to match the panel's select columns. Every
        /// non-aggregated column a select reads must be grouped here, so a column added to a
        /// panel's select needs its counterpart in the matching group method.
        /// </summary>
        private string MontaSQLGroupOrderBy()
        {
            string retorno = string.Empty;

            switch (_filtrosConsultas.PainelTela)
            {
                case PainelTela.Atividades:
                    retorno = MontaSQLGroupOrderByAtividades();
                    break;
                case PainelTela.Cidades:
                    retorno = MontaSQLGroupOrderByCidades();
                    break;
                case PainelTela.Clientes:
                    retorno = MontaSQLGroupOrderByClientes();
                    break;
                case PainelTela.Empresas:
                    retorno = MontaSQLGroupOrderByEmpresas();
                    break;
                case PainelTela.Grafico:
                    retorno = MontaSQLGroupOrderByGrafico();
                    break;
                case PainelTela.Mapa:
                    retorno = MontaSQLGroupOrderByMapa();
                    break;
                case PainelTela.Marcas:
                    retorno = MontaSQLGroupByMarcas();
                    break;
                case PainelTela.Produtos:
                    retorno = MontaSQLGroupByProdutos();
                    break;
                case PainelTela.Similaridade:
                    retorno = MontaSQLGroupOrderBySimilaridades();
                    break;
                case PainelTela.Vendedores:
                    retorno = MontaSQLGroupOrderByVendedores();
                    break;
                case PainelTela.CategoriasProdutos:
                    retorno = MontaSQLGroupByCategoriasProdutos();
                    break;
            }

            return retorno;
        }

        #region Regras Painel Atividades

        /// <summary>
        /// Drill-down of the Atividades panel: activities, then the clients of an activity, then
        /// the products of a client. Every row carries the code being expanded as CodPai, with its
        /// quotes doubled by EscaparAspas.
        /// </summary>
        private string MontaSQLSelectAtividades()
        {
            string retorno = "  Select '" + EscaparAspas(_filtrosConsultas.CodigoAgrupamento) + "' as CodPai, " + Environment.NewLine;

            // NivelGrid is converted to the panel's own level enum. A level outside the three
            // cases adds no Cod, Descricao or Tipo columns.
            switch (Evvavex.Util.EnumHelper.RetornaEnum<Atividades.Enumerados.NivelGrid>(_filtrosConsultas.NivelGrid))
            {
                case Atividades.Enumerados.NivelGrid.Atividades:
                    // Notes whose client has no activity are grouped into one row described as
                    // having no registered activity, because the outer join leaves ati null.
                    retorno += " Convert(varchar, isnull(ati.Cod, '')) as Cod, " + Environment.NewLine;
                    retorno += " isnull(ati.Descricao, 'Sem Atividade Cadastrada') as Descricao, " + Environment.NewLine;
                    retorno += " 'ATI' as Tipo, " + Environment.NewLine;
                    break;
                case Atividades.Enumerados.NivelGrid.Clientes:
                    retorno += " Convert(varchar, nt.codClientes) as Cod, " + Environment.NewLine;
                    retorno += " nt.Cliente as Descricao, " + Environment.NewLine;
                    retorno += " 'CLI' as Tipo, " + Environment.NewLine;
                    break;
                case Atividades.Enumerados.NivelGrid.Produtos:
                    retorno += " Convert(varchar, nt.CodProdutos) as Cod, " + Environment.NewLine;
                    retorno += " nt.Produto as Descricao, " + Environment.NewLine;
                    retorno += " 'PRO' as Tipo, " + Environment.NewLine;
                    break;
            }

            return retorno;
        }

        /// <summary>
        /// Filters by the parent of the level shown. The top level has no parent, the client level
        /// takes the activity code as a quoted string, and the product level takes a client code
        /// converted to long.
        /// </summary>
        private string MontaSQLWhereAtividades()
        {
            string retorno = string.Empty;

            switch (Evvavex.Util.EnumHelper.RetornaEnum<Atividades.Enumerados.NivelGrid>(_filtrosConsultas.NivelGrid))
            {
                case Atividades.Enumerados.NivelGrid.Atividades:
                    break;

                case Atividades.Enumerados.NivelGrid.Clientes:
                    retorno = " And cli.CodAtividades = '" + EscaparAspas(_filtrosConsultas.CodigoAgrupamento) + "'" + Environment.NewLine;
                    break;

                case Atividades.Enumerados.NivelGrid.Produtos:
                    retorno = " And nt.CodClientes = " + Evvavex.Util.ConversorHelper.Long(_filtrosConsultas.CodigoAgrupamento) + Environment.NewLine;
                    break;
            }
            return retorno;
        }

        /// <summary>
        /// Groups by the level's code and description plus the year, and always orders by year.
        /// </summary>
        private string MontaSQLGroupOrderByAtividades()
        {
            string groupBy = string.Empty;
            string orderBy = " Order By YEAR(nt.dataemissao)";

            switch (Evvavex.Util.EnumHelper.RetornaEnum<Atividades.Enumerados.NivelGrid>(_filtrosConsultas.NivelGrid))
            {
                case Atividades.Enumerados.NivelGrid.Atividades:
                    groupBy = " Group By ati.Cod, ati.Descricao, YEAR(nt.DataEmissao)";
                    break;

                case Atividades.Enumerados.NivelGrid.Clientes:
                    groupBy = " Group By nt.CodClientes, nt.Cliente, YEAR(nt.DataEmissao)";
                    break;

                case Atividades.Enumerados.NivelGrid.Produtos:
                    groupBy = " Group By nt.CodProdutos, nt.Produto, YEAR(nt.DataEmissao)";
                    break;
            }

            // Mensal and ComparativoMensal both add the month to grouping and ordering, matching
            // the Mes column of the select.
            if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Enumerados.Agrupamento.ComparativoMensal)
            {
                groupBy += ", MONTH(nt.DataEmissao) ";
                orderBy += ", MONTH(nt.DataEmissao) ";
            }

            return groupBy + Environment.NewLine + orderBy;
        }

        #endregion

        #region Regras Painel Cidades

        /// <summary>
        /// Drill-down of the Cidades panel: states, cities, economic groups when grouping, clients,
        /// then products. City, group and client codes get the level id from RetornaIdDoEnumerado
        /// appended, which MontaSQLWhereCidades strips when the row is expanded. State codes carry
        /// no suffix.
        /// </summary>
        private string MontaSQLSelectCidades()
        {
            string retorno = "  Select '" + EscaparAspas(_filtrosConsultas.CodigoAgrupamento) + "' as CodPai, " + Environment.NewLine;

            Cidades.Enumerados.NivelGrid nivelGrid = Evvavex.Util.EnumHelper.RetornaEnum<Cidades.Enumerados.NivelGrid>(_filtrosConsultas.NivelGrid);

            switch (nivelGrid)
            {
                case Cidades.Enumerados.NivelGrid.Estados:
                    // With grouping by economic group, state and city come from the group head's
                    // address in cliAux rather than from the note.
                    if (_filtrosConsultas.AgruparClientesGrupoEconomico)
                    {
                        retorno += " cliAux.Estado as Cod, " + Environment.NewLine;
                        retorno += " cliAux.Estado as Descricao, " + Environment.NewLine;
                    }
                    else
                    {
                        retorno += " nt.Estado as Cod, " + Environment.NewLine;
                        retorno += " nt.Estado as Descricao, " + Environment.NewLine;
                    }
                    retorno += " 'EST' as Tipo, " + Environment.NewLine;
                    break;

                case Cidades.Enumerados.NivelGrid.Cidades:
                    if (_filtrosConsultas.AgruparClientesGrupoEconomico)
                    {
                        // City 1234 yields a Cod of "1234" followed by the city level id.
                        retorno += " CONVERT(varchar, cliAux.CodCidades) + '" + Cidades.Enumerados.NivelGrid.Cidades.RetornaIdDoEnumerado() + "' as Cod, " + Environment.NewLine;
                        retorno += " cliAux.Cidade as Descricao, " + Environment.NewLine;
                    }
                    else
                    {
                        retorno += " Convert(varchar, nt.CodCidades) + '" + Cidades.Enumerados.NivelGrid.Cidades.RetornaIdDoEnumerado() + "' as Cod, " + Environment.NewLine;
                        retorno += " nt.Cidade as Descricao, " + Environment.NewLine;
                    }
                    retorno += " 'CID' as Tipo, " + Environment.NewLine;
                    break;

                // This level always reads cliAux, so it works only when
                // AgruparClientesGrupoEconomico is set, which is when MontaSQLFrom adds the OUTER
                // APPLY.
                case Cidades.Enumerados.NivelGrid.GrupoEconomico:
                    retorno += " CONVERT(varchar, cliAux.Cod) + '" + Cidades.Enumerados.NivelGrid.GrupoEconomico.RetornaIdDoEnumerado() + "' as Cod, " + Environment.NewLine;
                    // When exporting, group heads that have members are marked with " (Grupo
                    // Econ.)" in the description. Otherwise the plain name is used and the
                    // GrupoEconomico column carries the mark.
                    if (_filtrosConsultas.Exportar)
                        retorno += " cliAux.Descricao + CASE WHEN cliAux.GrupoEconomico = 1 THEN ' (Grupo Econ.)' ELSE '' END as Descricao, " + Environment.NewLine;
                    else
                        retorno += " cliAux.Descricao as Descricao, " + Environment.NewLine;
                    retorno += " cliAux.GrupoEconomico as GrupoEconomico, " + Environment.NewLine;
                    retorno += " 'CLIGE' as Tipo, " + Environment.NewLine;
                    break;

                case Cidades.Enumerados.NivelGrid.Clientes:
                    retorno += " Convert(varchar, nt.CodClientes) + '" + Cidades.Enumerados.NivelGrid.Clientes.RetornaIdDoEnumerado() + "' as Cod, " + Environment.NewLine;
                    retorno += " nt.Cliente as Descricao, " + Environment.NewLine;
                    retorno += " 'CLI' as Tipo, " + Environment.NewLine;
                    break;

                case Cidades.Enumerados.NivelGrid.Produtos:
                    retorno += " Convert(varchar, nt.CodProdutos) as Cod, " + Environment.NewLine;
                    retorno += " nt.Produto as Descricao, " + Environment.NewLine;
                    retorno += " 'PRO' as Tipo, " + Environment.NewLine;
                    break;
            }



            // Other levels emit a constant 0, so every level returns the same columns.
            if (nivelGrid != Cidades.Enumerados.NivelGrid.GrupoEconomico)
                retorno += " 0 as GrupoEconomico, " + Environment.NewLine;

            return retorno;
        }

        /// <summary>
        /// CodigoAgrupamento is the Cod of the row being expanded; an empty value adds no
        /// condition.
        /// </summary>
        private string MontaSQLWhereCidades()
        {
            string retorno = string.Empty;

            if (!string.IsNullOrEmpty(_filtrosConsultas.CodigoAgrupamento))
            {
                // Dropping the last character undoes the one-character level id appended in the
                // select, so "1234" plus a one-character id gives 1234.
                long codigo = Evvavex.Util.ConversorHelper.Long(_filtrosConsultas.CodigoAgrupamento.Remove(_filtrosConsultas.CodigoAgrupamento.Length - 1));

                switch (Evvavex.Util.EnumHelper.RetornaEnum<Cidades.Enumerados.NivelGrid>(_filtrosConsultas.NivelGrid))
                {
                    case Cidades.Enumerados.NivelGrid.Estados:
                        break;
                    case Cidades.Enumerados.NivelGrid.Cidades:
                        // At the city level the parent is a state, whose code has no suffix. The
                        // full value is therefore used as a quoted string instead of the trimmed
                        // number.
                        if (_filtrosConsultas.AgruparClientesGrupoEconomico)
                            retorno = " AND cliAux.Estado = '" + EscaparAspas(_filtrosConsultas.CodigoAgrupamento) + "'" + Environment.NewLine;
                        else
                            retorno = " And nt.Estado = '" + EscaparAspas(_filtrosConsultas.CodigoAgrupamento) + "'" + Environment.NewLine;
                        break;
                    case Cidades.Enumerados.NivelGrid.GrupoEconomico:
                        // Group rows under a city are matched through the group head's city.
                        retorno = " AND cliAux.CodCidades = " + codigo + Environment.NewLine;
                        break;
                    case Cidades.Enumerados.NivelGrid.Clientes:
                        // With grouping, clients under a group row are the group's members and the
                        // head itself. Without grouping, the parent is a city.
                        if (_filtrosConsultas.AgruparClientesGrupoEconomico)
                            retorno = string.Format(" And ( cli.CodClientesGrupoEconomico = {0} OR cli.Cod = {1} ) ", codigo, codigo) + Environment.NewLine;
                        else
                            retorno = " And nt.CodCidades = " + codigo + Environment.NewLine;
                        break;
                    case Cidades.Enumerados.NivelGrid.Produtos:
                        // Products are listed for the client in the parent row.
                        retorno = " And nt.CodClientes = " + codigo + Environment.NewLine;
                        break;
                }
            }

            return retorno;
        }

        /// <summary>
        /// Mirrors the select of each level. The grouped columns come from cliAux under grouping
        /// and from the note otherwise, always with the year, and with the month for monthly
        /// groupings.
        /// </summary>
        private string MontaSQLGroupOrderByCidades()
        {
            string groupBy = string.Empty;
            string orderBy = " Order By YEAR(nt.dataemissao)";

            switch (Evvavex.Util.EnumHelper.RetornaEnum<Cidades.Enumerados.NivelGrid>(_filtrosConsultas.NivelGrid))
            {
                case Cidades.Enumerados.NivelGrid.Estados:
                    if (_filtrosConsultas.AgruparClientesGrupoEconomico)
                        groupBy = " GROUP BY cliAux.Estado, YEAR(nt.DataEmissao)";
                    else
                        groupBy = " Group By nt.estado, YEAR(nt.DataEmissao)";
                    break;

                case Cidades.Enumerados.NivelGrid.Cidades:
                    if (_filtrosConsultas.AgruparClientesGrupoEconomico)
                        groupBy = " GROUP BY cliAux.CodCidades, cliAux.Cidade, YEAR(nt.DataEmissao)";
                    else
                        groupBy = " Group By nt.CodCidades, nt.Cidade, YEAR(nt.DataEmissao)";
                    break;

                case Cidades.Enumerados.NivelGrid.GrupoEconomico:
                    groupBy = " GROUP BY cliAux.Cod, cliAux.Descricao, cliAux.GrupoEconomico, YEAR(nt.DataEmissao)";
                    break;

                case Cidades.Enumerados.NivelGrid.Clientes:
                    groupBy = " Group By nt.CodClientes, nt.Cliente, YEAR(nt.DataEmissao)";
                    break;

                case Cidades.Enumerados.NivelGrid.Produtos:
                    groupBy = " Group By nt.CodProdutos, nt.Produto, YEAR(nt.DataEmissao)";
                    break;
            }

            if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Enumerados.Agrupamento.ComparativoMensal)
            {
                groupBy += ", MONTH(nt.DataEmissao) ";
                orderBy += ", MONTH(nt.DataEmissao) ";
            }

            return groupBy + Environment.NewLine + orderBy;
        }

        #endregion

        #region Regras Painel Clientes

        /// <summary>
        /// Drill-down of the Clientes panel: economic groups when grouping, then clients, then the
        /// products of a client. Besides code and description, it returns a phone and
        /// DataUltimaVenda, the date of the latest sales note. That date comes from a correlated
        /// subquery that the switch opens and the lines after it finish.
        /// </summary>
        private string MontaSQLSelectClientes()
        {
            Clientes.Enumerados.NivelGrid nivelGrid = Evvavex.Util.EnumHelper.RetornaEnum<Clientes.Enumerados.NivelGrid>(_filtrosConsultas.NivelGrid);

            string retorno = " SELECT '" + EscaparAspas(_filtrosConsultas.CodigoAgrupamento) + "' as CodPai, " + Environment.NewLine;

            // Only the group level reads the mark from cliAux; other levels emit 0 so the columns
            // stay the same.
            if (nivelGrid == Clientes.Enumerados.NivelGrid.GrupoEconomico)
                retorno += " cliAux.GrupoEconomico as GrupoEconomico, " + Environment.NewLine;
            else
                retorno += " 0 as GrupoEconomico, " + Environment.NewLine;

            switch (nivelGrid)
            {
                case Clientes.Enumerados.NivelGrid.GrupoEconomico:
                    retorno += " CONVERT(varchar, cliAux.Cod) + '" + Clientes.Enumerados.NivelGrid.GrupoEconomico.RetornaIdDoEnumerado() + "' as Cod, " + Environment.NewLine;
                    if (_filtrosConsultas.Exportar)
                        retorno += " cliAux.Descricao + CASE WHEN cliAux.GrupoEconomico = 1 THEN ' (Grupo Econ.)' ELSE '' END as Descricao, " + Environment.NewLine;
                    else
                        retorno += " cliAux.Descricao as Descricao, " + Environment.NewLine;
                    // Telefone is one phone registered for the group head in TAB_Telefones, or
                    // empty text when there is none.
                    retorno += " isnull((SELECT TOP 1 tel.Descricao " + Environment.NewLine;
                    retorno += "         FROM TAB_Telefones tel " + Environment.NewLine;
                    retorno += "         WHERE tel.CodCadastro = cliAux.Cod " + Environment.NewLine;
                    retorno += "         AND tel.Tabela = 'TAB_Clientes' " + Environment.NewLine;
                    retorno += " ), '') as Telefone, " + Environment.NewLine;
                    retorno += " 'CLIGE' as Tipo,  " + Environment.NewLine;
                    retorno += " CONVERT(varchar, cliAux.Cod) as CodClientes, " + Environment.NewLine;
                    // Opens the DataUltimaVenda subquery: notes with situation 'N' and a sales
                    // nature, from the group head or any member. It stays open; the company,
                    // manager and employee filters after the switch, and the closing order by,
                    // complete it.
                    retorno += " isnull((SELECT TOP 1 nts.DataEmissao " + Environment.NewLine;
                    retorno += "         FROM TAB_Notas nts " + Environment.NewLine;
                    retorno += "         INNER JOIN TAB_NaturezaOperacao op ON nts.CodNaturezaOperacao = op.Cod " + Environment.NewLine;
                    retorno += "         INNER JOIN TAB_Clientes clis ON nts.CodClientes = clis.Cod " + Environment.NewLine;
                    retorno += "         WHERE nts.Situacao = 'N' " + Environment.NewLine;
                    retorno += "         AND op.VendaMercadorias = 1 " + Environment.NewLine;
                    retorno += _filtrosConsultas.FiltroNaturezasUsuario + Environment.NewLine;
                    retorno += "         AND (clis.Cod = cliAux.Cod OR clis.CodClientesGrupoEconomico = cliAux.Cod) " + Environment.NewLine;
                    break;

                case Clientes.Enumerados.NivelGrid.Clientes:
                    // Client codes get the level id appended, which MontaSQLWhereClientes strips
                    // when a client row is expanded.
                    retorno += " CONVERT(varchar, nt.codClientes) + '" + Clientes.Enumerados.NivelGrid.Clientes.RetornaIdDoEnumerado() + "' as Cod, " + Environment.NewLine;
                    retorno += " nt.cliente as Descricao, " + Environment.NewLine;
                    // Reads cli.Cod, which is why the client-level grouping adds cli.Cod.
                    retorno += " isnull((Select top 1 tel.Descricao From TAB_Telefones tel Where tel.CodCadastro = cli.Cod " + Environment.NewLine;
                    retorno += " And tel.Tabela = 'TAB_Clientes'), '') as Telefone, " + Environment.NewLine;
                    retorno += "'C' as Tipo,  " + Environment.NewLine;
                    retorno += " Convert(varchar,nt.codClientes) as CodClientes, " + Environment.NewLine;
                    retorno += " isnull((Select top 1 nts.DataEmissao From TAB_Notas nts " + Environment.NewLine;
                    retorno += "              INNER JOIN TAB_NaturezaOperacao op on nts.codNaturezaOperacao = op.cod " + Environment.NewLine;
                    retorno += "              where nts.situacao = 'N' And op.VendaMercadorias = 1 " + Environment.NewLine;
                    retorno += _filtrosConsultas.FiltroNaturezasUsuario + Environment.NewLine;
                    retorno += "              And nts.CodClientes = cli.Cod " + Environment.NewLine;
                    break;

                case Clientes.Enumerados.NivelGrid.Produtos:
                    retorno += " CONVERT(varchar, nt.codProdutos) + '" + Clientes.Enumerados.NivelGrid.Produtos.RetornaIdDoEnumerado() + "' as Cod, " + Environment.NewLine;
                    retorno += " nt.Produto as Descricao, " + Environment.NewLine;
                    retorno += " 'G' as Tipo,  " + Environment.NewLine;
                    retorno += " '' as CodClientes, " + Environment.NewLine;
                    // At the product level, the latest sale is searched among note items of this
                    // product sold to this client, so both prod.Cod and cli.Cod must be grouped.
                    retorno += " isnull((Select top 1 nts.DataEmissao From TAB_Notas nts " + Environment.NewLine;
                    retorno += "              INNER JOIN TAB_NotasITENS it on it.codNotas = nts.cod " + Environment.NewLine;
                    retorno += "              INNER JOIN TAB_NaturezaOperacao op on nts.codNaturezaOperacao = op.cod " + Environment.NewLine;
                    retorno += "              where nts.situacao = 'N' And op.VendaMercadorias = 1 " + Environment.NewLine;
                    retorno += _filtrosConsultas.FiltroNaturezasUsuario + Environment.NewLine;
                    retorno += " And it.codProdutos = prod.Cod And nts.CodClientes = cli.Cod " + Environment.NewLine;
                    break;
            }

            // Repeats the main query's company, manager and employee conditions inside the
            // subquery, so the last sale respects them too. No date condition is applied, so the
            // last sale may fall outside the chosen period.
            if (!string.IsNullOrEmpty(_filtrosConsultas.CodEmpresas))
                retorno += "              And nts.CodEmpresas in (" + ListaCodigos(_filtrosConsultas.CodEmpresas) + ")" + Environment.NewLine;

            if (_filtrosConsultas.CodGerentes.Count > 0)
                retorno += " And nts.CodVendedor in (Select Cod from TAB_Funcionarios where CodFuncionarios in (" + string.Join(",", _filtrosConsultas.CodGerentes) + ")) " + Environment.NewLine;

            if (!string.IsNullOrEmpty(_filtrosConsultas.CodFuncionarios))
                retorno += "              And nts.CodVendedor in (" + ListaCodigos(_filtrosConsultas.CodFuncionarios) + ")" + Environment.NewLine;

            // Closes the subquery. Ordering by date descending makes its TOP 1 the latest sale,
            // and ISNULL returns empty text when none exists.
            retorno += "              order by nts.dataEmissao desc),'') as DataUltimaVenda, " + Environment.NewLine;

            return retorno;
        }

        /// <summary>
        /// As on the Cidades panel, the trailing level id is dropped from CodigoAgrupamento before
        /// conversion. The group level has no parent condition.
        /// </summary>
        private string MontaSQLWhereClientes()
        {
            string retorno = string.Empty;

            if (!string.IsNullOrEmpty(_filtrosConsultas.CodigoAgrupamento))
            {
                long codigo = Evvavex.Util.ConversorHelper.Long(_filtrosConsultas.CodigoAgrupamento.Remove(_filtrosConsultas.CodigoAgrupamento.Length - 1));

                switch (Evvavex.Util.EnumHelper.RetornaEnum<Clientes.Enumerados.NivelGrid>(_filtrosConsultas.NivelGrid))
                {
                    case Clientes.Enumerados.NivelGrid.GrupoEconomico:
                        break;

                    case Clientes.Enumerados.NivelGrid.Clientes:
                        // With grouping, the parent is a group code, so both the head and its
                        // members match. Without grouping, only that client's notes match.
                        if (_filtrosConsultas.AgruparClientesGrupoEconomico)
                            retorno = string.Format(" And ( cli.CodClientesGrupoEconomico = {0} OR cli.Cod = {1} ) ", codigo, codigo) + Environment.NewLine;
                        else
                            retorno = " And nt.CodClientes = " + codigo + Environment.NewLine;
                        break;

                    case Clientes.Enumerados.NivelGrid.Produtos:
                        // Products are listed for the client in the parent row.
                        retorno = " And nt.CodClientes = " + codigo + Environment.NewLine;
                        break;
                }
            }

            return retorno;
        }

        /// <summary>
        /// Builds group and order together for each level. The nature code joins the grouping
        /// whenever the user has a nature fragment, which yields one row per nature. cli.Cod and
        /// prod.Cod are grouped because the phone and last-sale subqueries read them.
        /// </summary>
        private string MontaSQLGroupOrderByClientes()
        {
            string groupBy = string.Empty;

            switch (Evvavex.Util.EnumHelper.RetornaEnum<Clientes.Enumerados.NivelGrid>(_filtrosConsultas.NivelGrid))
            {
                case Clientes.Enumerados.NivelGrid.GrupoEconomico:
                    groupBy = " GROUP BY cliAux.Cod, cliAux.Descricao, cliAux.GrupoEconomico, YEAR(nt.DataEmissao)";

                    if (!string.IsNullOrEmpty(_filtrosConsultas.FiltroNaturezasUsuario))
                        groupBy = groupBy + ", nt.CodNaturezaOperacao";

                    if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Enumerados.Agrupamento.ComparativoMensal)
                    {
                        // The newline separates the grouping from the ordering that follows.
                        groupBy = groupBy + ", MONTH(nt.DataEmissao) " + Environment.NewLine;
                        groupBy = groupBy + " ORDER BY YEAR(nt.DataEmissao), MONTH(nt.DataEmissao)";
                    }
                    else
                    {
                        groupBy = groupBy + " ORDER BY YEAR(nt.DataEmissao)";
                    }
                    break;
                case Clientes.Enumerados.NivelGrid.Clientes:
                    groupBy = " Group By nt.CodClientes, nt.Cliente, YEAR(nt.DataEmissao)";

                    if (!string.IsNullOrEmpty(_filtrosConsultas.FiltroNaturezasUsuario))
                    {
                        groupBy = groupBy + ", nt.CodNaturezaOperacao";
                    }

                    if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Enumerados.Agrupamento.ComparativoMensal)
                    {
                        groupBy = groupBy + ", MONTH(nt.DataEmissao), cli.Cod " + Environment.NewLine;
                        groupBy = groupBy + " Order By YEAR(nt.DataEmissao), MONTH(nt.DataEmissao)";
                    }
                    else
                    {
                        groupBy = groupBy + ", cli.Cod " + Environment.NewLine;
                        groupBy = groupBy + " Order By YEAR(nt.DataEmissao)";
                    }
                    break;
                case Clientes.Enumerados.NivelGrid.Produtos:
                    groupBy = " Group By nt.CodProdutos, nt.Produto, YEAR(nt.DataEmissao)";

                    if (!string.IsNullOrEmpty(_filtrosConsultas.FiltroNaturezasUsuario))
                    {
                        groupBy = groupBy + ", nt.CodNaturezaOperacao";
                    }

                    if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Enumerados.Agrupamento.ComparativoMensal)
                    {
                        groupBy = groupBy + ", MONTH(nt.DataEmissao), prod.Cod, cli.Cod " + Environment.NewLine;
                        groupBy = groupBy + " Order By YEAR(nt.DataEmissao), MONTH(nt.DataEmissao)";
                    }
                    else
                    {
                        groupBy = groupBy + ", prod.Cod, cli.Cod " + Environment.NewLine;
                        groupBy = groupBy + " Order By YEAR(nt.DataEmissao)";
                    }
                    break;
            }

            return groupBy;
        }

        #endregion

        #region Regras Painel Empresas

        /// <summary>
        /// One row per company, with code and name. This panel has no drill-down and no panel
        /// condition in the where clause.
        /// </summary>
        private string MontaSQLSelectEmpresas()
        {
            string retorno = string.Empty;

            retorno = "  Select Convert(varchar, nt.codEmpresas) as Cod, " + Environment.NewLine;
            retorno += " nt.Empresa as Descricao, " + Environment.NewLine;

            return retorno;
        }

        private string MontaSQLGroupOrderByEmpresas()
        {
            // Groups by company and year, adding the month for monthly groupings.
            string groupBy = " Group By nt.codEmpresas, nt.Empresa, YEAR(nt.dataemissao)";
            string orderBy = " Order By YEAR(nt.dataemissao)";


            if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Enumerados.Agrupamento.ComparativoMensal)
            {
                groupBy += ", MONTH(nt.DataEmissao) ";
                orderBy += ", MONTH(nt.DataEmissao) ";
            }

            return groupBy + Environment.NewLine + orderBy;
        }

        #endregion

        #region Regras Painel Grafico

        /// <summary>
        /// Gives each row a Periodo label: the year for Anual, and otherwise month and year without
        /// padding, such as "3/2024", the same form as the numeric RetornaPeriodo.
        /// </summary>
        private string MontaSQLSelectGrafico()
        {
            string retorno = string.Empty;

            if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.Anual)
                retorno = " Select Convert(varchar, YEAR(nt.dataEmissao)) as Periodo, " + Environment.NewLine;
            else
                retorno = " Select Convert(varchar,MONTH(nt.dataEmissao)) + '/' + Convert(varchar, YEAR(nt.dataemissao)) as Periodo, " + Environment.NewLine;

            return retorno;
        }

        private string MontaSQLGroupOrderByGrafico()
        {
            // Grouping only by period gives one total per year or month across the whole filter.
            string groupBy = " Group By YEAR(nt.dataemissao)";
            string orderBy = " Order By YEAR(nt.dataemissao)";

            if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Enumerados.Agrupamento.ComparativoMensal)
            {
                groupBy += ", MONTH(nt.DataEmissao) ";
                orderBy += ", MONTH(nt.DataEmissao) ";
            }

            return groupBy + Environment.NewLine + orderBy;
        }

        #endregion

        #region Regras Painel Mapa

        /// <summary>
        /// One row per company, client and note city, with the IBGE city code and coordinates.
        /// Missing coordinates become empty text and a missing IBGE code becomes 0.
        /// </summary>
        private string MontaSQLSelectMapa()
        {
            string retorno = string.Empty;

            retorno = " Select nt.codEmpresas, " + Environment.NewLine;
            retorno += " nt.codClientes, " + Environment.NewLine;
            retorno += " nt.codCidades, " + Environment.NewLine;
            retorno += " nt.cliente, " + Environment.NewLine;
            retorno += " nt.cidade, " + Environment.NewLine;
            retorno += " nt.estado, " + Environment.NewLine;
            retorno += " isnull(cidnt.CodCidadeIBGE, 0) as CodCidadeIBGE, " + Environment.NewLine;
            retorno += " isnull(cidnt.Lat, '') as Lat, " + Environment.NewLine;
            retorno += " isnull(cidnt.Lng, '') as Lng, " + Environment.NewLine;

            return retorno;
        }

        private string MontaSQLGroupOrderByMapa()
        {
            // Repeats the isnull expressions of the select, because SQL Server requires
            // non-aggregated select expressions to appear in the grouping.
            string groupBy = " Group By nt.codEmpresas, nt.codClientes, nt.cliente, nt.CodCidades, nt.cidade, nt.estado, isnull(cidnt.Lat,''), isnull(cidnt.Lng,''), isnull(cidnt.CodCidadeIBGE, 0) ";
            // Ranks rows by value minus returns, largest first, whatever the analysis type.
            string orderBy = " Order By Sum(Valor - ValorDevolucao) desc ";

            return groupBy + Environment.NewLine + orderBy;
        }

        #endregion

        #region Regras Painel Marcas

        /// <summary>
        /// A CodigoAgrupamento that converts to 0 is the top level and lists brands; any other
        /// value lists the products of that brand. Products without a brand get a Cod of -1 and a
        /// fixed description, so that row can be expanded too.
        /// </summary>
        private string MontaSQLSelectMarcas()
        {
            string retorno = string.Empty;

            if (Evvavex.Util.ConversorHelper.Long(_filtrosConsultas.CodigoAgrupamento) == 0)
            {
                retorno = "Select Convert(varchar, " + Environment.NewLine;
                retorno += "              Case When Isnull(prod.CodProdutosMarcas, 0) > 0 " + Environment.NewLine;
                retorno += "                   Then Convert(varchar, mar.Cod) " + Environment.NewLine;
                retorno += "                   Else Convert(varchar, -1) " + Environment.NewLine;
                retorno += "              End) as Cod, " + Environment.NewLine;
                retorno += " Convert(varchar, 0) as CodPai, " + Environment.NewLine;

                retorno += "              Case When Isnull(prod.CodProdutosMarcas, 0) > 0 " + Environment.NewLine;
                retorno += "                   Then mar.Descricao " + Environment.NewLine;
                retorno += "                   Else 'Sem Marca Cadastrada' " + Environment.NewLine;
                retorno += "              End as Descricao, " + Environment.NewLine;
                retorno += " 'G' as Tipo, " + Environment.NewLine;
                retorno += " '' as CodProdutos, " + Environment.NewLine;
            }
            else
            {
                // Product codes are prefixed with the text '1000', so product 57 becomes "100057".
                retorno = " Select '1000' + Convert(varchar, nt.codProdutos) as Cod, " + Environment.NewLine;
                retorno += " '" + EscaparAspas(_filtrosConsultas.CodigoAgrupamento) + "' as CodPai, " + Environment.NewLine;
                retorno += " nt.produto as Descricao, " + Environment.NewLine;
                retorno += " 'P' as Tipo, " + Environment.NewLine;
                retorno += " Convert(varchar,nt.codProdutos) as CodProdutos,  " + Environment.NewLine;
            }

            return retorno;
        }

        private string MontaSQLWhereMarcas()
        {
            string retorno = string.Empty;

            // A code of -1, from the no-brand row, becomes CodProdutosMarcas = 0, and a positive
            // code filters that brand. 0 and other negative values add nothing.
            long codMarcas = Evvavex.Util.ConversorHelper.Long(_filtrosConsultas.CodigoAgrupamento);
            if (codMarcas > 0 || codMarcas == -1)
                retorno = " And prod.CodProdutosMarcas = " + (codMarcas == -1 ? 0 : codMarcas) + Environment.NewLine;

            return retorno;
        }

        /// <summary>
        /// The top level groups by brand columns and period, and the product level by product and
        /// period. No order by is added for this panel.
        /// </summary>
        private string MontaSQLGroupByMarcas()
        {
            string groupBy = string.Empty;

            if (Evvavex.Util.ConversorHelper.Long(_filtrosConsultas.CodigoAgrupamento) == 0)
            {
                groupBy = " Group By YEAR(nt.DataEmissao)";

                if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Enumerados.Agrupamento.ComparativoMensal)
                    groupBy += ", MONTH(nt.DataEmissao) ";

                groupBy += ", mar.cod, mar.Descricao, prod.CodProdutosMarcas ";
            }
            else
            {
                groupBy = " Group By nt.CodProdutos, nt.CodProdutosGrupos, prod.CodProdutosMarcas, nt.Produto, YEAR(nt.dataemissao) ";

                if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Enumerados.Agrupamento.ComparativoMensal)
                    groupBy += ", MONTH(nt.DataEmissao) ";
            }

            return groupBy;
        }

        #endregion

        #region Regras Painel Produtos

        /// <summary>
        /// MontaSQLAgrupamento chooses between product-group rows and the product rows of one
        /// group, and both return NivelGrupo. Product rows have a Cod of '1000' plus the product
        /// code, with the group code as CodPai.
        /// </summary>
        private string MontaSQLSelectProdutos()
        {
            string retorno = string.Empty;

            if (!_filtrosEspecificos.MontaSQLAgrupamento)
            {
                retorno = "  Select '1000' + Convert(varchar,nt.codProdutos) as Cod, " + Environment.NewLine;
                retorno += " Convert(varchar, nt.codProdutosGrupos) as CodPai, " + Environment.NewLine;
                retorno += " nt.produto as Descricao, " + Environment.NewLine;
                retorno += " 'P' as Tipo, " + Environment.NewLine;
                retorno += " Convert(varchar,nt.codProdutos) as CodProdutos,  " + Environment.NewLine;
            }
            else
            {
                retorno = " Select Convert(varchar, nt.CodProdutosGrupos) as Cod, " + Environment.NewLine;
                retorno += " '" + EscaparAspas(_filtrosConsultas.CodigoAgrupamento) + "' as CodPai, " + Environment.NewLine;
                retorno += " ' ' as Descricao, " + Environment.NewLine;
                retorno += " 'G' as Tipo, " + Environment.NewLine;
                retorno += " '' as CodProdutos, " + Environment.NewLine;
            }

            retorno += " nt.NivelGrupo, " + Environment.NewLine;

            return retorno;
        }

        private string MontaSQLWhereProdutos()
        {
            string retorno = string.Empty;

            // Product rows are limited to the group whose code is being expanded.
            if (!_filtrosEspecificos.MontaSQLAgrupamento)
                retorno = " And nt.CodProdutosGrupos = " + Evvavex.Util.ConversorHelper.Long(_filtrosConsultas.CodigoAgrupamento) + Environment.NewLine;
            else
            {
                // Group rows keep notes whose NivelGrupo starts with any requested Nivel. For
                // levels "01" and "03", the condition is NivelGrupo Like '01%' OR NivelGrupo Like
                // '03%'.
                retorno = " And ( ";
                int contadorAgrupamentos = 0;
                foreach (Produtos.ModelView.MV_Agrupamentos agrupamento in _filtrosEspecificos.Agrupamentos)
                {
                    // The counter puts OR before every pattern after the first.
                    if (contadorAgrupamentos > 0)
                        retorno += " OR ";

                    retorno += "  nt.NivelGrupo Like '" + agrupamento.Nivel + "%' " + Environment.NewLine;
                    contadorAgrupamentos++;
                }
                retorno += " ) ";
            }

            return retorno;
        }

        private string MontaSQLGroupByProdutos()
        {
            string groupBy = string.Empty;

            // Product rows group by product, group, brand and level, while group rows group by
            // level and group code; both group by year.
            if (!_filtrosEspecificos.MontaSQLAgrupamento)
                groupBy = " Group By nt.CodProdutos, nt.CodProdutosGrupos, prod.CodProdutosMarcas, nt.Produto, nt.NivelGrupo, YEAR(nt.dataemissao)  ";
            else
                groupBy = " Group By YEAR(nt.DataEmissao), nt.NivelGrupo, nt.CodProdutosGrupos ";

            if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Enumerados.Agrupamento.ComparativoMensal)
                groupBy += ", MONTH(nt.DataEmissao) ";

            return groupBy;
        }

        #endregion

        #region Regras Painel Similaridades

        /// <summary>
        /// An empty CodigoAgrupamento lists similarity groups, with null groups shown as an empty
        /// code. Otherwise it lists the products of the given group, described as code -
        /// description.
        /// </summary>
        private string MontaSQLSelectSimilaridades()
        {
            string retorno = string.Empty;

            if (string.IsNullOrEmpty(_filtrosConsultas.CodigoAgrupamento))
            {
                retorno = "  Select isnull(prod.GrupoSimilaridade, '') as Cod, " + Environment.NewLine;
                retorno += " '' as SimilaridadePai, " + Environment.NewLine;
                retorno += " isnull(prod.GrupoSimilaridade, '') as Descricao, " + Environment.NewLine;
                retorno += " 'S' as Tipo, " + Environment.NewLine;
            }
            else
            {
                retorno = "  Select Convert(varchar, prod.Cod) as Cod, " + Environment.NewLine;
                retorno += "'" + EscaparAspas(_filtrosConsultas.CodigoAgrupamento) + "' as SimilaridadePai, " + Environment.NewLine;
                retorno += " Convert(varchar, prod.Cod) + ' - ' + prod.Descricao as Descricao, " + Environment.NewLine;
                retorno += " 'P' as Tipo, " + Environment.NewLine;
            }

            return retorno;
        }

        private string MontaSQLWhereSimilaridades()
        {
            string retorno = string.Empty;

            // "semGrupo" selects products with no similarity group, matching both null and empty
            // through isnull. Other values are compared as quoted text.
            if (!string.IsNullOrEmpty(_filtrosConsultas.CodigoAgrupamento))
                retorno = " And isnull(prod.GrupoSimilaridade, '') = '" + (_filtrosConsultas.CodigoAgrupamento.Equals("semGrupo") ? "" : EscaparAspas(_filtrosConsultas.CodigoAgrupamento)) + "'" + Environment.NewLine;

            return retorno;
        }

        private string MontaSQLGroupOrderBySimilaridades()
        {
            string groupBy = string.Empty;
            string orderBy = " Order By YEAR(nt.dataemissao)";

            // The top level groups by similarity group and the product level by product, both with
            // the year, and with the month for monthly groupings.
            if (string.IsNullOrEmpty(_filtrosConsultas.CodigoAgrupamento))
                groupBy = " Group By isnull(prod.GrupoSimilaridade,''), YEAR(nt.DataEmissao)";
            else
                groupBy = " Group By prod.Cod, prod.Descricao, YEAR(nt.dataemissao)";

            if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Enumerados.Agrupamento.ComparativoMensal)
            {
                groupBy += ", MONTH(nt.DataEmissao) ";
                orderBy += ", MONTH(nt.DataEmissao) ";
            }

            return groupBy + Environment.NewLine + orderBy;
        }

        #endregion

        #region Regras Painel Vendedores

        /// <summary>
        /// One row per seller; Descricao and DescricaoTooltip both carry the seller name. The
        /// select adds no period columns, so each row totals the whole filtered range.
        /// </summary>
        private string MontaSQLSelectVendedores()
        {
            string retorno = string.Empty;

            retorno = "  Select nt.CodVendedor as Cod, " + Environment.NewLine;
            retorno += " nt.Vendedor as Descricao, " + Environment.NewLine;
            retorno += " nt.Vendedor as DescricaoTooltip, " + Environment.NewLine;

            return retorno;
        }

        private string MontaSQLGroupOrderByVendedores()
        {
            string retorno = string.Empty;

            retorno = " Group By nt.CodVendedor, nt.Vendedor " + Environment.NewLine;

            // Ranks sellers by the analysis measure, largest first. Valor and Quantidade use total
            // value and total quantity, while weight analyses use weight net of returns, computed
            // the same way as in the select.
            if (_filtrosConsultas.AnaliseProdutos == AnaliseProdutos.Valor)
                retorno += " Order By Sum(nt.valor) desc ";
            else if (_filtrosConsultas.AnaliseProdutos == AnaliseProdutos.Quantidade)
                retorno += " Order By Sum(nt.QuantidadeLiquida) Desc ";
            else if (_filtrosConsultas.TipoPeso == TipoPeso.PesoBruto)
            {
                // Lot weights read itpeso, which MontaSQLFrom joins on this panel whenever the
                // setting is on.
                if (_db.ConfGeral.CalcularPesoPorLote.GetValueOrDefault())
                {
                    retorno += "  Order By (Sum(Case DevolucaoNotaOrigem When 0 Then itpeso.PesoBruto Else 0 End) - ";
                    retorno += "            Sum(Case DevolucaoNotaOrigem When 0 Then 0 Else itpeso.PesoBruto End)) Desc ";
                }
                else
                {
                    retorno += " Order By (Sum(Case DevolucaoNotaOrigem When 0 Then nt.QuantidadeLiquida Else 0 End * ";
                    retorno += "               Case PesoBrutoProduto When 0 Then 1 Else PesoBrutoProduto End) - ";
                    retorno += "           Sum(Case DevolucaoNotaOrigem When 0 Then 0 Else QuantidadeLiquida End * ";
                    retorno += "               Case PesoBrutoProduto When 0 Then 1 Else PesoBrutoProduto End)) Desc ";
                }
            }
            else
            {
                if (_db.ConfGeral.CalcularPesoPorLote.GetValueOrDefault())
                {
                    retorno += "  Order By (Sum(Case DevolucaoNotaOrigem When 0 Then itpeso.PesoLiquido Else 0 End) - ";
                    retorno += "            Sum(Case DevolucaoNotaOrigem When 0 Then 0 Else itpeso.PesoLiquido End)) Desc ";
                }
                else
                {
                    retorno += " Order By (Sum(Case DevolucaoNotaOrigem When 0 Then nt.QuantidadeLiquida Else 0 End * ";
                    retorno += "               Case PesoLiquidoProduto When 0 Then 1 Else PesoLiquidoProduto End) - ";
                    retorno += "           Sum(Case DevolucaoNotaOrigem When 0 Then 0 Else QuantidadeLiquida End * ";
                    retorno += "               Case PesoLiquidoProduto When 0 Then 1 Else PesoLiquidoProduto End)) Desc ";
                }
            }

            return retorno;
        }

        #endregion

        #region Regras Painel Comparativo Período

        /// <summary>
        /// Lists the periods between DataInicial and DataFinal as integers: years for Anual, yyyyMM
        /// otherwise. At least one period is always returned, because each loop adds a period
        /// before it checks the end.
        /// </summary>
        internal List<int> MontaPeriodos(MV_FiltrosPeriodo filtros)
        {
            List<int> periodos = new List<int>();
            int anoComparativo = filtros.DataInicial.Year;
            int mesComparativo = filtros.DataInicial.Month;

            switch (filtros.Agrupamento)
            {
                // From 2022 to 2024, this gives 2022, 2023 and 2024.
                case Agrupamento.Anual:
                    while (true)
                    {
                        periodos.Add(anoComparativo);
                        anoComparativo++;
                        if (filtros.DataFinal.Year < anoComparativo)
                            break;
                    }
                    break;

                // Each month of the range is paired with the same month in AnoComparacao.
                case Agrupamento.ComparativoMensal:
                    while (true)
                    {
                        // The earlier year comes first. With AnoComparacao 2023 and dates from
                        // January to March 2024, the list is 202301, 202401, 202302, 202402,
                        // 202303, 202403.
                        if (filtros.AnoComparacao < anoComparativo)
                        {
                            periodos.Add(Evvavex.Util.ConversorHelper.Int(filtros.AnoComparacao.ToString() + mesComparativo.ToString("00")));
                            periodos.Add(Evvavex.Util.ConversorHelper.Int(anoComparativo.ToString() + mesComparativo.ToString("00")));
                        }
                        else
                        {
                            periodos.Add(Evvavex.Util.ConversorHelper.Int(anoComparativo.ToString() + mesComparativo.ToString("00")));
                            periodos.Add(Evvavex.Util.ConversorHelper.Int(filtros.AnoComparacao.ToString() + mesComparativo.ToString("00")));
                        }

                        // December rolls over to January of the next year, so ranges that cross a
                        // year boundary continue.
                        if (mesComparativo == 12)
                        {
                            mesComparativo = 1;
                            anoComparativo++;
                        }
                        else
                            mesComparativo++;

                        // Stops once the next month lies after DataFinal's month. Days are
                        // ignored, so a range ending on 1 March still includes March.
                        if (Evvavex.Util.ConversorHelper.Int(filtros.DataFinal.ToString("yyyyMM")) < Evvavex.Util.ConversorHelper.Int(anoComparativo.ToString() + mesComparativo.ToString("00")))
                            break;
                    }
                    break;

                // From November 2023 to February 2024, this gives 202311, 202312, 202401 and
                // 202402.
                case Agrupamento.Mensal:
                    while (true)
                    {
                        periodos.Add(Evvavex.Util.ConversorHelper.Int(anoComparativo.ToString() + mesComparativo.ToString("00")));

                        if (mesComparativo == 12)
                        {
                            mesComparativo = 1;
                            anoComparativo++;
                        }
                        else
                            mesComparativo++;

                        if (Evvavex.Util.ConversorHelper.Int(filtros.DataFinal.ToString("yyyyMM")) < Evvavex.Util.ConversorHelper.Int(anoComparativo.ToString() + mesComparativo.ToString("00")))
                            break;
                    }
                    break;
            }

            return periodos;
        }

        /// <summary>
        /// Writes a value into slot codPeriodo of the row, the counterpart of
        /// RetornaValorTotalColuna. Indices outside 0 to 23 are ignored, leaving the row unchanged.
        /// </summary>
        internal void PopulaValorPeriodo(MV_DadosPainel dadosPainel, int codPeriodo, decimal valor)
        {
            switch (codPeriodo)
            {
                case 0: dadosPainel.P0 = valor; break;
                case 1: dadosPainel.P1 = valor; break;
                case 2: dadosPainel.P2 = valor; break;
                case 3: dadosPainel.P3 = valor; break;
                case 4: dadosPainel.P4 = valor; break;
                case 5: dadosPainel.P5 = valor; break;
                case 6: dadosPainel.P6 = valor; break;
                case 7: dadosPainel.P7 = valor; break;
                case 8: dadosPainel.P8 = valor; break;
                case 9: dadosPainel.P9 = valor; break;
                case 10: dadosPainel.P10 = valor; break;
                case 11: dadosPainel.P11 = valor; break;
                case 12: dadosPainel.P12 = valor; break;
                case 13: dadosPainel.P13 = valor; break;
                case 14: dadosPainel.P14 = valor; break;
                case 15: dadosPainel.P15 = valor; break;
                case 16: dadosPainel.P16 = valor; break;
                case 17: dadosPainel.P17 = valor; break;
                case 18: dadosPainel.P18 = valor; break;
                case 19: dadosPainel.P19 = valor; break;
                case 20: dadosPainel.P20 = valor; break;
                case 21: dadosPainel.P21 = valor; break;
                case 22: dadosPainel.P22 = valor; break;
                case 23: dadosPainel.P23 = valor; break;
            }
        }

        #endregion

        /// <summary>
        /// Uses the same two-level scheme as the Marcas panel, but for product categories. A
        /// CodigoAgrupamento of 0 lists categories, with -1 for products without one, and any other
        /// value lists that category's products.
        /// </summary>
        private string MontaSQLSelectCategoriasProdutos()
        {
            string retorno = string.Empty;

            if (Evvavex.Util.ConversorHelper.Long(_filtrosConsultas.CodigoAgrupamento) == 0)
            {
                retorno = "Select Convert(varchar, " + Environment.NewLine;
                retorno += "              Case When Isnull(prod.CodCategorias, 0) > 0 " + Environment.NewLine;
                retorno += "                   Then Convert(varchar, cat.Cod) " + Environment.NewLine;
                retorno += "                   Else Convert(varchar, -1) " + Environment.NewLine;
                retorno += "              End) as Cod, " + Environment.NewLine;
                retorno += " Convert(varchar, 0) as CodPai, " + Environment.NewLine;

                retorno += "              Case When Isnull(prod.CodCategorias, 0) > 0 " + Environment.NewLine;
                retorno += "                   Then cat.Descricao " + Environment.NewLine;
                retorno += "                   Else 'Sem Categoria Cadastrada' " + Environment.NewLine;
                retorno += "              End as Descricao, " + Environment.NewLine;
                retorno += " 'G' as Tipo, " + Environment.NewLine;
                retorno += " '' as CodProdutos, " + Environment.NewLine;
            }
            else
            {
                // Product rows use the same '1000' prefix as the Marcas and Produtos panels.
                retorno = " Select '1000' + Convert(varchar, nt.codProdutos) as Cod, " + Environment.NewLine;
                retorno += " '" + EscaparAspas(_filtrosConsultas.CodigoAgrupamento) + "' as CodPai, " + Environment.NewLine;
                retorno += " nt.produto as Descricao, " + Environment.NewLine;
                retorno += " 'P' as Tipo, " + Environment.NewLine;
                retorno += " Convert(varchar,nt.codProdutos) as CodProdutos,  " + Environment.NewLine;
            }

            return retorno;
        }

        private string MontaSQLWhereCategorias()
        {
            string retorno = string.Empty;

            // A code of -1 becomes CodCategorias = 0, and positive codes filter that category. 0
            // adds no condition.
            long codcat = Evvavex.Util.ConversorHelper.Long(_filtrosConsultas.CodigoAgrupamento);
            if (codcat > 0 || codcat == -1)
                retorno = " And prod.CodCategorias = " + (codcat == -1 ? 0 : codcat) + Environment.NewLine;

            return retorno;
        }

        private string MontaSQLGroupByCategoriasProdutos()
        {
            string groupBy = string.Empty;

            // The top level groups by category columns and period, and the product level by
            // product and period.
            if (Evvavex.Util.ConversorHelper.Long(_filtrosConsultas.CodigoAgrupamento) == 0)
            {
                groupBy = " Group By YEAR(nt.DataEmissao)";

                if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Enumerados.Agrupamento.ComparativoMensal)
                    groupBy += ", MONTH(nt.DataEmissao) ";

                groupBy += ", cat.cod, cat.Descricao, prod.CodCategorias ";
            }
            else
            {
                groupBy = " Group By nt.CodProdutos, nt.CodProdutosGrupos, prod.CodCategorias, nt.Produto, YEAR(nt.dataemissao) ";

                if (_filtrosConsultas.Agrupamento == Enumerados.Agrupamento.Mensal || _filtrosConsultas.Agrupamento == Enumerados.Agrupamento.ComparativoMensal)
                    groupBy += ", MONTH(nt.DataEmissao) ";
            }

            return groupBy;
        }

        #endregion
    }
}
