/*
 * Turns values typed into a web ListView of custom filter and parameter rows into SQL WHERE
 * fragments and readable labels for reports, spreadsheets and indicator goals.
 * RetornaCamposListView reads one row's controls, by component kind, into a value model. The first
 * RetornaFiltroPersonalizado finds the row for a stored filter record, joins its value with the
 * record's database metadata and passes the result to the second overload. That overload picks
 * operators through RetornaOperacaoSQL, returns the condition and adds a label to the list
 * RetornaFiltros exposes. RetornaFiltrosPersonalizadosIndicadoresMetasValores builds per-filter
 * CodAgrupamento conditions tied to a goal-grouping subquery, and all of them share one data
 * context.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Text;
using System.Web;
using System.Web.UI.WebControls;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CentrosCusto.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using Telerik.Web.UI;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros
{

    public class FiltrosParametrosPersonalizados
    {
        #region Campos
        /// <summary>
        /// Data context used for the record lookups, the report-version query and the Componentes
        /// and Indicadores helpers this class creates; it comes from the constructor.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Collects one label/value pair each time the second RetornaFiltroPersonalizado ends with
        /// a non-empty description; nothing in this class clears it, so building several conditions
        /// on the same instance keeps adding pairs.
        /// </summary>
        private List<MV_Filtros> _filtros = new List<MV_Filtros>();
        #endregion

        /// <summary>
        /// Passing an existing context lets the caller share its unit of work with this class; with
        /// no argument the instance opens and keeps its own DataBaseEntities.
        /// </summary>
        public FiltrosParametrosPersonalizados(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        /// <summary>
        /// Retorna o filtro personalizado aplicado a um relatório, planilha, ou indicador
        /// </summary>
        /// <param name="filtroAlias"></param>
        /// <param name="filtroParametroPersonalizado"></param>
        /// <param name="filtrosTela"></param>
        /// <param name="retornaVazio"></param>
        /// <returns></returns>
        public string RetornaFiltroPersonalizado(string filtroAlias, TAB_FiltrosParametrosPersonalizados filtroParametroPersonalizado, MV_FiltrosParametrosPersonalizadosListView filtrosTela, bool retornaVazio = false)
        {
            // Starts empty so that, without screen filters, the join below has nothing to match;
            // valoresComponentes then comes out null and the overload returns only the neutral
            // condition ("1 = 1 " or empty).
            var filtrosParametrosPersonalizados = new List<MV_FiltrosParametrosPersonalizados>();

            if (filtrosTela != null)
            {
                // Picks the row whose hidden ltrCodCampo literal equals this record's Cod and
                // whose ltrCodTipoRegistro literal parses to Filtro; FirstOrDefault yields null
                // when no row matches, and RetornaCamposListView then returns an empty model that
                // carries no filter code from the screen.
                var itemConsulta =
                    filtrosTela.ListView.Items.Where(
                        item =>
                            ConversorHelper.Int(((Literal)item.FindControl("ltrCodCampo")).Text) ==
                            filtroParametroPersonalizado.Cod &&
                            EnumHelper.RetornaEnum<TipoRegistroFiltrosParametros>(((Literal)item.FindControl("ltrCodTipoRegistro")).Text) ==
                            TipoRegistroFiltrosParametros.Filtro).FirstOrDefault();

                // The call passes rotinasAutomaticas as false, so Data and Periodo values are read
                // from the screen's date boxes, and it leaves codificarCampoTexto false, so text
                // values are not URL-encoded.
                filtrosParametrosPersonalizados =
                    new List<MV_FiltrosParametrosPersonalizados>()
                    {
                        RetornaCamposListView(
                            filtrosTela.ListView,
                            itemConsulta,
                            filtrosTela.ProdutosCRM,
                            filtrosTela.CentrosCustoGridItens,
                            false)
                    };
            }

            // The database query is limited to records of the same report version that are filters
            // or SQL-query parameters; AsEnumerable moves the rest into memory so the join with
            // the local one-item list runs in LINQ to Objects, matching the record Cod to the
            // screen value's CodFiltrosParametrosPersonalizados and taking metadata from the
            // record and Valor from the screen.
            var valoresComponentes =
                _db.TAB_FiltrosParametrosPersonalizados.Where(
                    x =>
                        x.CodGeradorRelatoriosVersoes == filtroParametroPersonalizado.CodGeradorRelatoriosVersoes &&
                        (x.TipoRegistro == TipoRegistroFiltrosParametros.Filtro ||
                         ((int?)x.TipoParametro ==
                          (int?) TipoParametroFiltrosParametros.ParametroConsultaSQL)))
                    .AsEnumerable()
                    .Join(filtrosParametrosPersonalizados, fp => fp.Cod, vlv => vlv.CodFiltrosParametrosPersonalizados,
                        (fp, vlv) => new MV_ValoresComponentes
                        {
                            Nome = fp.Nome,
                            Componente = fp.Componente,
                            Descricao = fp.Descricao,
                            MultiplaEscolha = fp.PermiteMultiplaSelecaoItens,
                            Opcional = fp.Opcional,
                            Operacao = fp.Operacao,
                            TipoCampo = fp.TipoCampo,
                            Valor = vlv.Valor
                        }).FirstOrDefault();

            // The SQL text itself is produced by the overload that works on MV_ValoresComponentes,
            // which also records the label in _filtros.
            return this.RetornaFiltroPersonalizado(filtroAlias, valoresComponentes, retornaVazio);
        }

        /// <summary>
        /// Retorna uma entidade do tipo MV_FiltrosParametrosPersonalizados, através dos campos da ListView de filtros e parâmetros
        /// </summary>
        /// <param name="listView"></param>
        /// <param name="item"></param>
        /// <param name="codificarCampoTexto"></param>
        /// <returns></returns>
        public MV_FiltrosParametrosPersonalizados RetornaCamposListView(ListView listView, ListViewDataItem item, List<MV_ProdutosCRMGridView> produtosCRM, List<MV_CentrosCustoGridView> centrosDeCusto, bool rotinasAutomaticas, bool codificarCampoTexto = false)
        {
            // This empty model is what the method returns when item is null, so callers get an
            // object with no code, name or value rather than null.
            var filtroParametroPersonalizado = new MV_FiltrosParametrosPersonalizados();
            // The four strings start empty; a component branch that assigns nothing leaves
            // valorCampo empty, and the mandatory check after the switch then rejects a
            // non-optional field.
            var valorCampo = string.Empty;
            var valorDescricaoCampo = string.Empty;
            var valorCampoAuxiliar = string.Empty;
            var valorDescricaoCampoAuxiliar = string.Empty;

            if (item != null)
            {
                // Only the Texto branch reads this checkbox, to choose between one free-text value
                // and a list of values.
                var chkPermiteMultiplaSelecaoItens =
                    (CheckBox)item.FindControl("chkPermiteMultiplaSelecaoItens");

                var listaItens = new List<MV_ListaItens>();
                // Grid of items already added to this row; Componentes.RetornaItensGrid turns it
                // into MV_ListaItens, and an empty result sends the branches below to
                // RetornaItensAdd instead.
                var gridListaItens = (Util.UI.Controls.GridView)item.FindControl("gvwItensLista");
                var listaItensConsulta = new List<MV_ListaItens>();
                // The record is looked up by the integer in the row's ltrCodCampo literal;
                // int.Parse throws FormatException when that text is not an integer.
                var tabFiltrosParametrosPersonalizados = _db.TAB_FiltrosParametrosPersonalizados.Find(int.Parse(((Literal)item.FindControl("ltrCodCampo")).Text));
                // Field name used in validation errors: the record description with spaces removed
                // and passed through TextoHelper.RemoveAcentos, so "Data Inicio" becomes
                // "DataInicio" and Periodo errors append "DataInicial" or "DataFinal" to it.
                var campoTela = TextoHelper.RemoveAcentos(tabFiltrosParametrosPersonalizados.Descricao.Replace(" ", ""));
                var componentes = new Componentes(_db);

                // Each component kind stores its value in a text form that the second
                // RetornaFiltroPersonalizado decodes for the same kind, so a change here needs the
                // matching change there.
                switch (tabFiltrosParametrosPersonalizados.Componente)
                {
                    case ComponenteFiltrosParametros.Checkbox:

                        // Stored as "true"/"false" with the descriptions "Verdadeiro"/"Falso"; the
                        // condition side reads Valor back with ConversorHelper.Bool.
                        if (((CheckBox)item.FindControl("chkCampo")).Checked)
                        {
                            valorCampo = "true";
                            valorDescricaoCampo = "Verdadeiro";
                        }
                        else
                        {
                            valorCampo = "false";
                            valorDescricaoCampo = "Falso";
                        }
                        break;
                    case ComponenteFiltrosParametros.RadioButton:

                        // The selected item's Value becomes the stored value and its visible Text
                        // the description; the condition side quotes the value as a string
                        // literal.
                        var raSelecao = (RadioButtonList)item.FindControl("rblCampo");

                        valorCampo = raSelecao.SelectedItem.Value;
                        valorDescricaoCampo = raSelecao.SelectedItem.Text;
                        break;
                    case ComponenteFiltrosParametros.Data:

                        // Automatic routines skip the date box, so valorCampo stays empty and a
                        // non-optional Data field fails the mandatory check after the switch.
                        if (!rotinasAutomaticas)
                            valorCampo = ((TextBox)item.FindControl("txtCampoData")).Text;

                        break;
                    case ComponenteFiltrosParametros.Periodo:

                        if (rotinasAutomaticas)
                        {
                            // In automatic routines the row's interval text is parsed to
                            // PeriodoAtualizacaoGrafico and its numeric id is stored; the
                            // condition side, seeing no '#', turns that id back into start and end
                            // dates through AjustaDataPorPeriodoDeAtualizacao.
                            var tipoEnumeradoAtualizacaoPeriodoGrafico =
                                EnumHelper.RetornaIdDoEnumerado(EnumHelper.RetornaEnum<PeriodoAtualizacaoGrafico>(((Literal)item.FindControl("ltrTextoIntervalo")).Text));

                            valorCampo = tipoEnumeradoAtualizacaoPeriodoGrafico.ToString();

                            // For the one id compared here, the id is replaced by the row's own
                            // start and end boxes in the same "start#end" form the screen branch
                            // produces, so the condition side splits it rather than resolving a
                            // period.
                            if (valorCampo == "19")
                            {
                                valorCampo = ((TextBox)item.FindControl("txtDataInicial")).Text +
                                    "#" +
                                    ((TextBox)item.FindControl("txtDataFinal")).Text;
                            }
                        }
                        else
                        {
                            // Only non-optional periods require both dates; each missing one
                            // raises its own error, naming campoTela plus "DataInicial" or
                            // "DataFinal" so the screen can point at the right box.
                            if (!tabFiltrosParametrosPersonalizados.Opcional)
                            {
                                if (string.IsNullOrWhiteSpace(((TextBox)item.FindControl("txtCampoPeriodoDataInicial")).Text))
                                    throw new RegraDeNegocioException("Data inicial do período não informada.", new AttributeValidation { Name = campoTela + "DataInicial" });

                                if (string.IsNullOrWhiteSpace(((TextBox)item.FindControl("txtCampoPeriodoDataFinal")).Text))
                                    throw new RegraDeNegocioException("Data final do período não informada.", new AttributeValidation { Name = campoTela + "DataFinal" });
                            }

                            // The '#' separator is always written, even with both boxes blank: the
                            // result "#" is split by the condition side into two empty dates, so
                            // no period clause is added for an optional field.
                            valorCampo = ((TextBox)item.FindControl("txtCampoPeriodoDataInicial")).Text + "#" +
                                         ((TextBox)item.FindControl("txtCampoPeriodoDataFinal")).Text;
                        }

                        break;
                    case ComponenteFiltrosParametros.Texto:

                        // With multiple selection the value is a comma list: grid items first, or,
                        // when the grid is empty, the items kept for this row index by
                        // RetornaItensAdd.
                        if (chkPermiteMultiplaSelecaoItens.Checked)
                        {
                            listaItensConsulta = componentes.RetornaItensGrid(gridListaItens);

                            if (listaItensConsulta.Count == 0)
                            {
                                var itensAdd = componentes.RetornaItensAdd(listView, ConversorHelper.Int(item.DataItemIndex));

                                foreach (var itemAdd in itensAdd)
                                {
                                    // Each added key is normalised to the field's type; only
                                    // ValorFiltro, the display form without SQL quotes, goes into
                                    // the stored value, e.g. Alfanumerico "ab" gives DescricaoItem
                                    // "ab" and CodItem "'ab'", and the condition side quotes it
                                    // again later.
                                    var valores = RetornaValoresFiltrosTexto(tabFiltrosParametrosPersonalizados.TipoCampo, itemAdd.Key);

                                    listaItens.Add(new MV_ListaItens
                                    {
                                        CodItem = valores.ValorCampo,
                                        DescricaoItem = codificarCampoTexto ? HttpUtility.UrlEncode(valores.ValorFiltro) : valores.ValorFiltro

                                    });
                                }
                                // Stored value is the comma-joined display forms, e.g. items "a"
                                // and "b" give "a,b".
                                valorCampo = string.Join(",", listaItens.Select(x => x.DescricaoItem).ToArray());
                            }
                            else
                            {
                                // Grid descriptions come first and any non-blank text box value is
                                // appended after a comma, e.g. grid items A and B with text C give
                                // "A,B,C"; the encoding flag applies to both parts.
                                if (codificarCampoTexto)
                                {
                                    valorCampo = string.Join(",", listaItensConsulta.Select(x => HttpUtility.UrlEncode(x.DescricaoItem)).ToArray()) +
                                                 (string.IsNullOrWhiteSpace(((TextBox)item.FindControl("txtCampoTexto")).Text)
                                                    ? ""
                                                    : "," + HttpUtility.UrlEncode(((TextBox)item.FindControl("txtCampoTexto")).Text));
                                }
                                else
                                {
                                    valorCampo = string.Join(",", listaItensConsulta.Select(x => x.DescricaoItem).ToArray()) +
                                                 (string.IsNullOrWhiteSpace(((TextBox)item.FindControl("txtCampoTexto")).Text)
                                                    ? ""
                                                    : "," + ((TextBox)item.FindControl("txtCampoTexto")).Text);
                                }
                            }
                        }
                        else
                        {
                            // Single selection keeps the raw text box content; quoting and type
                            // conversion happen on the condition side.
                            valorCampo = ((TextBox)item.FindControl("txtCampoTexto")).Text;
                        }

                        break;
                    case ComponenteFiltrosParametros.ListaCRMProdutos:

                        // Keeps the CRM product codes whose ListViewDataItemIndex equals this
                        // row's index, joined by commas; with no product list the value stays
                        // empty.
                        if (produtosCRM != null)
                            valorCampo = string.Join(",",
                                produtosCRM.Where(x =>
                                        x.ListViewDataItemIndex == item.DataItemIndex)
                                    .Select(x => x.CodProdutosCRM)
                                    .ToList());

                        break;

                    case ComponenteFiltrosParametros.ListaCentrosCusto:
                     
                            // Serialises the first cost-centre value list linked to this row's
                            // index to JSON; the condition side deserialises it back into a
                            // List<MV_CentrosCusto>.
                            valorCampo = JsonHelper.SerializeObject(
                                centrosDeCusto.Where(x =>
                                    x.ListViewDataItemIndex == item.DataItemIndex)
                                    .Select(x => x.ValoresCentrosCusto).FirstOrDefault());                      
                        break;
                    default:

                        // Every other list component follows the same grid-or-added-items rule,
                        // but stores codes and descriptions in separate comma lists when the grid
                        // is empty.
                        listaItensConsulta = componentes.RetornaItensGrid(gridListaItens);

                        if (listaItensConsulta.Count == 0)
                        {
                            var itensAdd = componentes.RetornaItensAdd(listView, ConversorHelper.Int(item.DataItemIndex));

                            // Keys become the stored codes and values the descriptions, in the
                            // same order, so the condition side can show descriptions while
                            // filtering on codes.
                            valorCampo = string.Join(",", itensAdd.Keys);
                            valorDescricaoCampo = string.Join(",", itensAdd.Values);
                            valorCampo = valorCampo == null ? string.Empty : valorCampo;
                            valorDescricaoCampo = valorDescricaoCampo == null ? string.Empty : valorDescricaoCampo;

                            // The auxiliary combo is optional on the row; the as cast gives null
                            // when the control is absent or of another type, and the auxiliary
                            // values then stay empty.
                            var cbCampoTelaAuxiliar = item.FindControl("drlCampoAuxiliar") as RadComboBox;

                            if (ConversorHelper.Bool(tabFiltrosParametrosPersonalizados.CarregarInscricoesCliente) && cbCampoTelaAuxiliar != null)
                            {
                                // Auxiliary keys end up in ValorCampoAuxiliar, which the condition
                                // side turns into a CodClientesInscricoes clause when
                                // CarregarInscricoesCliente is set.
                                var itensAddAuxiliar = componentes.RetornaItensCamposAuxiliaresAdd(listView, ConversorHelper.Int(item.DataItemIndex));

                                valorCampoAuxiliar = string.Join(",", itensAddAuxiliar.Keys);
                                valorDescricaoCampoAuxiliar = string.Join(",", itensAddAuxiliar.Values);
                                valorCampoAuxiliar = valorCampoAuxiliar == null ? string.Empty : valorCampoAuxiliar;
                                valorDescricaoCampoAuxiliar = valorDescricaoCampoAuxiliar == null ? string.Empty : valorDescricaoCampoAuxiliar;
                            }
                        }
                        else
                        {
                            // When the grid has items the whole list is stored as JSON; the
                            // condition side recognises this form by its leading "[{" and splits
                            // it back into codes and descriptions.
                            valorCampo = JsonHelper.SerializeObject(listaItensConsulta);
                        }

                        break;
                }

                // Mandatory check for every component kind at once, after the switch; Checkbox
                // always writes "true" or "false", so it never fails here.
                if (!tabFiltrosParametrosPersonalizados.Opcional && string.IsNullOrWhiteSpace(valorCampo))
                    throw new RegraDeNegocioException("Valor não informado.", new AttributeValidation { Name = campoTela });


                ////Remove a "," do inicio caso tenha
                valorCampo = valorCampo?.TrimStart(',');
                // Only leading commas are removed, and only from the value and its description;
                // trailing commas and the auxiliary fields are left as built.
                valorDescricaoCampo = valorDescricaoCampo?.TrimStart(',');


                // Carries the record's Cod so the first RetornaFiltroPersonalizado can join this
                // value back to its database record.
                filtroParametroPersonalizado = new MV_FiltrosParametrosPersonalizados
                {
                    CodFiltrosParametrosPersonalizados = tabFiltrosParametrosPersonalizados.Cod,
                    Nome = tabFiltrosParametrosPersonalizados.Nome,
                    Valor = valorCampo,
                    ValorDescricao = valorDescricaoCampo,
                    ValorCampoAuxiliar = valorCampoAuxiliar,
                    ValorDescricaoCampoAuxiliar = valorDescricaoCampoAuxiliar
                };
            }

            return filtroParametroPersonalizado;
        }

        /// <summary>
        /// Retorna operação utilizada na comparação do filtro
        /// </summary>
        /// <param name="operacao"></param>
        /// <param name="componente"></param>
        /// <param name="permiteSelecaoMultiplaItens"></param>
        /// <returns></returns>
        private string RetornaOperacaoSQL(OperacaoFiltrosParametros operacao, ComponenteFiltrosParametros componente, bool permiteSelecaoMultiplaItens = false)
        {
            // Stays empty for an operation not listed below, and the caller then places the value
            // directly after the column name.
            var operador = string.Empty;

            // List-style operators open a parenthesis (" in ( " and " not in ( ") that every
            // caller closes after the values; scalar operators do not, e.g. Igual with a list
            // component gives " in ( " and the caller appends "'1','2' ) ".
            switch (operacao)
            {
                case OperacaoFiltrosParametros.DiferenteDe:

                    switch (componente)
                    {
                        // These four kinds compare with one value under DiferenteDe; under Igual
                        // the list below omits Periodo, which therefore falls to the " in ( "
                        // default.
                        case ComponenteFiltrosParametros.Checkbox:
                        case ComponenteFiltrosParametros.Periodo:
                        case ComponenteFiltrosParametros.Data:
                        case ComponenteFiltrosParametros.RadioButton:

                            operador = " <> ";

                            break;
                        default:

                            operador = " not in ( ";

                            break;
                    }
                    break;
                case OperacaoFiltrosParametros.Igual:

                    switch (componente)
                    {
                        case ComponenteFiltrosParametros.Checkbox:
                        case ComponenteFiltrosParametros.Data:
                        case ComponenteFiltrosParametros.RadioButton:

                            operador = " = ";

                            break;
                        // Only the Texto branch of the second RetornaFiltroPersonalizado passes
                        // permiteSelecaoMultiplaItens; every other caller leaves it false, which
                        // for Texto gives " = ".
                        case ComponenteFiltrosParametros.Texto:

                            if (permiteSelecaoMultiplaItens) 
                                operador = " in ( ";
                            else
                                operador = " = ";

                            break;
                        default:

                            operador = " in ( ";
                            break;
                    }

                    break;
                // Comparison operators ignore the component kind and never open a parenthesis.
                case OperacaoFiltrosParametros.Maior:

                    operador = " > ";

                    break;
                case OperacaoFiltrosParametros.MaiorIgual:

                    operador = " >= ";

                    break;
                case OperacaoFiltrosParametros.Menor:

                    operador = " < ";

                    break;
                case OperacaoFiltrosParametros.MenorIgual:

                    operador = " <= ";

                    break;
            }

            return operador;
        }

        /// <summary>
        /// Builds an OR list of cost-centre pairs over two column aliases, the first for the cost
        /// centre and the second for the sub cost centre; with Igual and aliases a.CC,a.Sub,
        /// entries (5, sub 7) and (8, no sub description) give "(a.CC = '5' AND a.Sub = '7') OR
        /// (a.CC = '8')".
        /// </summary>
        private string RetornaSQLCentrosCusto(List<string> aliasCentrosCusto, List<MV_CentrosCusto> CodigosCentrosCusto, OperacaoFiltrosParametros operacaoFiltro)
        {
            string stSQLWhere = string.Empty;
            string stOperacao = string.Empty;

            // Only Igual and DiferenteDe map to an operator; any other operation leaves stOperacao
            // empty.
            switch (operacaoFiltro)
            {
                case OperacaoFiltrosParametros.Igual:
                    stOperacao = " = ";
                    break;
                case OperacaoFiltrosParametros.DiferenteDe:
                    stOperacao = " <> ";
                    break;
            }

            foreach (var item in CodigosCentrosCusto)
            {
                // Entries with a code of zero or less are skipped; if every entry is skipped the
                // result is empty and the caller keeps its earlier condition.
                if (item.CodCentrosCusto > 0)
                {
                    // The OR separator is added before every pair except the first, so the result
                    // never starts or ends with OR.
                    if (!string.IsNullOrWhiteSpace(stSQLWhere))
                        stSQLWhere += " OR ";

                    stSQLWhere = stSQLWhere + "(" + aliasCentrosCusto[0] + stOperacao + "'" + item.CodCentrosCusto.ToString() + "'";

                    // The sub cost-centre clause is added whenever the description is anything
                    // other than the empty string, so a null description also adds it.
                    if (item.DescricaoSubCentrosCusto != string.Empty)
                        stSQLWhere = stSQLWhere + " AND " + aliasCentrosCusto[1] + stOperacao + "'" + item.CodSubCentrosCusto.ToString() + "'";

                    stSQLWhere += ")";
                }
            }

            return stSQLWhere;
        }

        /// <summary>
        /// Returns two forms of one text value: ValorFiltro for display and ValorCampo for the SQL
        /// literal. Alfanumerico "O'Neil" gives "O'Neil" and "'O''Neil'"; Valor goes through
        /// ConversorHelper.Decimal, and with a culture that writes a decimal comma 1234,5 gives
        /// display "1234,5" and SQL "1234.5"; Inteiro gives the same integer text in both. A null
        /// or other type leaves both null.
        /// </summary>
        private MV_ValoresFiltros RetornaValoresFiltrosTexto(TipoCampoFiltrosParametros? tipoCampo, string valorCampo)
        {
            var valores = new MV_ValoresFiltros();

            switch (tipoCampo)
            {
                case TipoCampoFiltrosParametros.Alfanumerico:
                    valores.ValorFiltro = valorCampo;
                    valores.ValorCampo = "'" + TrataAspasSQL(valorCampo) + "'";
                    break;
                case TipoCampoFiltrosParametros.Valor:
                    valorCampo = ConversorHelper.Decimal(valorCampo).ToString();
                    valores.ValorFiltro = valorCampo;
                    valores.ValorCampo = valorCampo.Replace(".", "").Replace(",", ".");
                    break;
                case TipoCampoFiltrosParametros.Inteiro:
                    valores.ValorFiltro = ConversorHelper.Int(valorCampo).ToString();
                    valores.ValorCampo = valores.ValorFiltro;
                    break;
            }

            return valores;
        }

        /// <summary>
        /// Doubles each single quote so the value stays inside one SQL string literal; null stays
        /// null through the ?. operator.
        /// </summary>
        private static string TrataAspasSQL(string valor)
        {
            return valor?.Replace("'", "''");
        }

        /// <summary>
        /// Retorna qualquer filtro utilizado
        /// </summary>
        /// <returns></returns>
        public List<MV_Filtros> RetornaFiltros()
        {
            // Returns the instance list itself, so entries the caller adds or removes change what
            // later calls see.
            return _filtros;
        }

        /// <summary>
        /// Loops over the filter records, finds each record's screen row and builds a SQL fragment
        /// for it against indicator goal values; each non-empty fragment becomes one entry whose
        /// Operador is E for DiferenteDe and Ou otherwise, with ChaveAgrupamento set to the
        /// grouping key used.
        /// </summary>
        public List<MV_FiltrosIndicadorMetasValores> RetornaFiltrosPersonalizadosIndicadoresMetasValores(Indicadores.FonteDados fonteDados, List<TAB_FiltrosParametrosPersonalizados> filtrosParametrosPersonalizados,
            MV_FiltrosParametrosPersonalizadosListView mvFiltrosParametrosPersonalizados, int codIndicadoresNewRepositorioMetas, List<MV_IndicadoresRepositorioMetasAgrupamentos> indicadoresRepositorioMetasAgrupamentos)
        {
            var mvFiltrosIndicadorMetasValores = new List<MV_FiltrosIndicadorMetasValores>();
            // chaveEnumerada is reset for each filter so a key from one filter never reaches the
            // generic block of the next; chaveEnumeradaEspecifica is always assigned in the
            // cost-centre branches before it is read.
            int chaveEnumerada = 0;
            int chaveEnumeradaEspecifica = 0;
            var condicaoSql = string.Empty;
            // Becomes true after the first generic grouping fragment and stays true for the
            // remaining filters, so every later generic fragment starts with " OR ".
            var fazerJoin = false;
            var indicadoresBS = new Indicadores.Indicadores(_db);
            // One builder is reused across filters and cleared at the start of each iteration, so
            // each fragment contains only its own filter.
            var stFiltro = new StringBuilder();

            foreach (var filtro in filtrosParametrosPersonalizados)
            {
                condicaoSql = string.Empty;
                stFiltro.Clear();

                chaveEnumerada = 0;

                // Same row lookup as the first RetornaFiltroPersonalizado: the ltrCodCampo code
                // must match the record and the row type must be Filtro; records with no matching
                // row add nothing.
                var item = mvFiltrosParametrosPersonalizados.ListView.Items.Where(itemListView =>
                    ConversorHelper.Int(((Literal)itemListView.FindControl("ltrCodCampo")).Text) == filtro.Cod &&
                    EnumHelper.RetornaEnum<TipoRegistroFiltrosParametros>(((Literal)itemListView.FindControl("ltrCodTipoRegistro")).Text) ==
                    TipoRegistroFiltrosParametros.Filtro).FirstOrDefault();

                if (item != null)
                {
                    // The data source decides which grouping enum translates the component into a
                    // key; components not listed for a source leave the key at 0 and produce no
                    // generic fragment.
                    switch (fonteDados)
                    {
                        case Indicadores.FonteDados.NotasValor:
                        case Indicadores.FonteDados.NotasQuantidade:

                            #region NotasFiscais

                            switch (filtro.Componente)
                            {
                                case ComponenteFiltrosParametros.ListaCidades:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.Cidade);

                                    break;
                                case ComponenteFiltrosParametros.ListaClientes:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.Cliente);

                                    break;
                                case ComponenteFiltrosParametros.ListaEmpresas:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.Empresa);

                                    break;
                                case ComponenteFiltrosParametros.ListaEstados:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.Estado);

                                    break;
                                case ComponenteFiltrosParametros.ListaNaturezasOperacao:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.NaturezaOperacao);

                                    break;
                                case ComponenteFiltrosParametros.ListaProdutos:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.Produto);

                                    break;
                                case ComponenteFiltrosParametros.ListaProdutosCategorias:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.Categoria);

                                    break;
                                case ComponenteFiltrosParametros.ListaProdutosGrupos:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.GrupoProduto);

                                    break;
                                case ComponenteFiltrosParametros.ListaProdutosMarcas:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.MarcaProduto);

                                    break;
                                case ComponenteFiltrosParametros.ListaVendedores:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.Vendedor);

                                    break;
                                case ComponenteFiltrosParametros.ListaGrupoSimilaridade:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.GrupoSimilaridade);

                                    break;
                                case ComponenteFiltrosParametros.ListaCentrosCusto:

                                    // Cost centres are handled in their own method rather than in
                                    // the generic block, and only when this goal has a grouping of
                                    // the cost-centre type.
                                    chaveEnumeradaEspecifica = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorNotas.CentrosDeCusto);

                                    if (indicadoresRepositorioMetasAgrupamentos.Where(x => x.CodIndicadoresNewRepositorioMetas == codIndicadoresNewRepositorioMetas &&
                                                                                           x.TipoAgrupamento == chaveEnumeradaEspecifica).Count() > 0)
                                    {
                                        //Verifica por " AND " se "Diferente de", por " OR " se "Igual"
                                        if (mvFiltrosIndicadorMetasValores.Count > 0)
                                        {
                                            // The separator is placed at the start of this
                                            // filter's own fragment and only once an earlier
                                            // filter has produced an entry; filtro.Operacao.Value
                                            // throws InvalidOperationException when the operation
                                            // is null.
                                            if (EnumHelper.RetornaEnum<OperacaoFiltrosParametros>((int)filtro.Operacao.Value) == OperacaoFiltrosParametros.DiferenteDe)
                                                condicaoSql += " AND ";
                                            else
                                                condicaoSql += " OR ";
                                        }

                                        condicaoSql += RetornaFiltroCentrosCustoIndicadoresMetasValores(item, chaveEnumeradaEspecifica, filtro, mvFiltrosParametrosPersonalizados, codIndicadoresNewRepositorioMetas);

                                    }

                                    break;
                                case ComponenteFiltrosParametros.Periodo:

                                    // Period filters need no matching goal grouping; the fragment
                                    // compares the goal's DataInicial and DataFinal columns with
                                    // the row's dates.
                                    if (mvFiltrosIndicadorMetasValores.Count > 0)
                                    {
                                        if (EnumHelper.RetornaEnum<OperacaoFiltrosParametros>((int)filtro.Operacao.Value) == OperacaoFiltrosParametros.DiferenteDe)
                                            condicaoSql += " AND ";
                                        else
                                            condicaoSql += " OR ";
                                    }

                                    condicaoSql += RetornaFiltroPeriodoIndicadoresMetasValores(item);

                                    break;

                            }

                            #endregion

                            break;
                        case Indicadores.FonteDados.FinanceiroMovimentacaoRegimeCaixa:

                            #region MovimentacaoFinanceira

                            switch (filtro.Componente)
                            {
                                // For the cash-movement source only Empresa goes through the
                                // generic grouping block; cost centres and periods use their own
                                // branches.
                                case ComponenteFiltrosParametros.ListaEmpresas:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorFinanceiro.Empresa);

                                    break;
                                case ComponenteFiltrosParametros.ListaCentrosCusto:

                                    chaveEnumeradaEspecifica = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorFinanceiro.CentrosDeCusto);

                                    if (indicadoresRepositorioMetasAgrupamentos.Where(x => x.CodIndicadoresNewRepositorioMetas == codIndicadoresNewRepositorioMetas &&
                                                                                         x.TipoAgrupamento == chaveEnumeradaEspecifica).Count() > 0)
                                    {
                                        //Verifica por " AND " se "Diferente de", por " OR " se "Igual"
                                        if (mvFiltrosIndicadorMetasValores.Count > 0)
                                        {
                                            if (EnumHelper.RetornaEnum<OperacaoFiltrosParametros>((int)filtro.Operacao.Value) == OperacaoFiltrosParametros.DiferenteDe)
                                                condicaoSql += " AND ";
                                            else
                                                condicaoSql += " OR ";
                                        }

                                        condicaoSql += RetornaFiltroCentrosCustoIndicadoresMetasValores(item, chaveEnumeradaEspecifica, filtro, mvFiltrosParametrosPersonalizados, codIndicadoresNewRepositorioMetas);

                                    }

                                    break;
                                case ComponenteFiltrosParametros.Periodo:

                                    if (mvFiltrosIndicadorMetasValores.Count > 0)
                                    {
                                        if (EnumHelper.RetornaEnum<OperacaoFiltrosParametros>((int)filtro.Operacao.Value) == OperacaoFiltrosParametros.DiferenteDe)
                                            condicaoSql += " AND ";
                                        else
                                            condicaoSql += " OR ";
                                    }

                                    condicaoSql += RetornaFiltroPeriodoIndicadoresMetasValores(item);

                                    break;

                            }

                            #endregion

                            break;
                        case Indicadores.FonteDados.PedidosValor:
                        case Indicadores.FonteDados.PedidosQuantidade:

                            #region PedidosVenda

                            // The order sources map more list components than notes do, including
                            // order status, but have no cost-centre branch.
                            switch (filtro.Componente)
                            {
                                case ComponenteFiltrosParametros.ListaCidades:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorPedidos.Cidade);

                                    break;
                                case ComponenteFiltrosParametros.ListaClientes:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorPedidos.Cliente);

                                    break;
                                case ComponenteFiltrosParametros.ListaEmpresas:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorPedidos.Empresa);

                                    break;
                                case ComponenteFiltrosParametros.ListaEstados:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorPedidos.Estado);

                                    break;
                                case ComponenteFiltrosParametros.ListaNaturezasOperacao:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorPedidos.NaturezaOperacao);

                                    break;
                                case ComponenteFiltrosParametros.ListaPedidosStatus:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorPedidos.StatusPedido);

                                    break;
                                case ComponenteFiltrosParametros.ListaProdutos:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorPedidos.Produto);

                                    break;
                                case ComponenteFiltrosParametros.ListaProdutosCategorias:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorPedidos.Categoria);

                                    break;
                                case ComponenteFiltrosParametros.ListaProdutosGrupos:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorPedidos.GrupoProduto);

                                    break;
                                case ComponenteFiltrosParametros.ListaProdutosMarcas:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorPedidos.MarcaProduto);

                                    break;
                                case ComponenteFiltrosParametros.ListaVendedores:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorPedidos.Vendedor);

                                    break;
                                case ComponenteFiltrosParametros.ListaGrupoSimilaridade:

                                    chaveEnumerada = EnumHelper.RetornaIdDoEnumerado(AgrupamentoIndicadorPedidos.GrupoSimilaridade);

                                    break;
                                case ComponenteFiltrosParametros.Periodo:

                                    if (mvFiltrosIndicadorMetasValores.Count > 0)
                                    {
                                        if (EnumHelper.RetornaEnum<OperacaoFiltrosParametros>((int)filtro.Operacao.Value) == OperacaoFiltrosParametros.DiferenteDe)
                                            condicaoSql += " AND ";
                                        else
                                            condicaoSql += " OR ";
                                    }

                                    condicaoSql += RetornaFiltroPeriodoIndicadoresMetasValores(item);

                                    break;

                            }

                            #endregion

                            break;
                    }

                    //Aplica condicao generica do chave enumerada
                    if (chaveEnumerada > 0)
                    {
                        // The generic fragment is built only when the goal has a grouping of this
                        // key's type, so selections for groupings the goal lacks are ignored.
                        if (indicadoresRepositorioMetasAgrupamentos.Where(x => x.CodIndicadoresNewRepositorioMetas == codIndicadoresNewRepositorioMetas &&
                                                                               x.TipoAgrupamento == chaveEnumerada).Count() > 0)
                        {
                            var gvwItensLista = (Util.UI.Controls.GridView)item.FindControl("gvwItensLista");

                            var componentes = new Componentes(_db);

                            // Grid items come first; when the grid is empty the items kept for the
                            // row index by RetornaItensAdd are used as code/description pairs.
                            var listaItensConsulta = componentes.RetornaItensGrid(gvwItensLista);

                            if (listaItensConsulta.Count == 0)
                            {
                                var itensAdd = componentes.RetornaItensAdd(mvFiltrosParametrosPersonalizados.ListView, ConversorHelper.Int(item.DataItemIndex));

                                foreach (var itemAdd in itensAdd)
                                {
                                    listaItensConsulta.Add(new MV_ListaItens
                                    {
                                        CodItem = itemAdd.Key,
                                        DescricaoItem = itemAdd.Value
                                    });
                                }
                            }

                            // With no items nothing is appended and fazerJoin keeps its value, so
                            // the next fragment gets no OR prefix on this filter's account.
                            if (listaItensConsulta.Count > 0)
                            {
                                var trataGrupoProduto = false;
                                // The multiple-selection flag is not passed, so list components
                                // get " in ( " or " not in ( ", closed by the ") " added below.
                                var operadorSql = RetornaOperacaoSQL(filtro.Operacao.GetValueOrDefault(OperacaoFiltrosParametros.Igual), filtro.Componente);

                                switch (fonteDados)
                                {
                                    case Indicadores.FonteDados.NotasQuantidade:
                                    case Indicadores.FonteDados.NotasValor:

                                        // The id is turned back into the data source's grouping
                                        // enum, and only the product-group grouping needs
                                        // expansion into subgroups.
                                        if (EnumHelper.RetornaEnum<AgrupamentoIndicadorNotas>(chaveEnumerada) == AgrupamentoIndicadorNotas.GrupoProduto)
                                            trataGrupoProduto = true;

                                        break;
                                    case Indicadores.FonteDados.PedidosQuantidade:
                                    case Indicadores.FonteDados.PedidosValor:

                                        if (EnumHelper.RetornaEnum<AgrupamentoIndicadorPedidos>(chaveEnumerada) == AgrupamentoIndicadorPedidos.GrupoProduto)
                                            trataGrupoProduto = true;

                                        break;
                                }

                                // Each selected group is listed together with the children
                                // returned by Grupo.RetornaGruposFilhos, e.g. group 3 with
                                // children 4 and 5 gives '3','4','5', so goals set on subgroups
                                // also match.
                                if (trataGrupoProduto)
                                {
                                    //Precisa expandir os grupos produtos
                                    Grupo grupoBs = new Grupo();
                                    List<int> listaGrupos = new List<int>();

                                    foreach (var grupoPesquisado in listaItensConsulta)
                                    {
                                        listaGrupos.Add(ConversorHelper.Int(grupoPesquisado.CodItem));
                                        listaGrupos.AddRange(grupoBs.RetornaGruposFilhos(ConversorHelper.Int(grupoPesquisado.CodItem)));
                                    }

                                    // The fragment opens a parenthesis before CodAgrupamento,
                                    // closes the in-list with ") " and leaves the outer
                                    // parenthesis to the subquery text, e.g. " (CodAgrupamento  in
                                    // ( '3','4') AND CodIndicadoresNewRepositorioMetasAgrupamentos
                                    // = (SELECT ...) ) ".
                                    stFiltro.AppendLine((fazerJoin ? " OR " : "") + " (CodAgrupamento " + operadorSql + string.Join(",", listaGrupos.Select(x => "'" + x.ToString() + "'").ToList()) + ") ");
                                    stFiltro.AppendLine(RetornaFiltroRepositorioMetasAgrupamentos(chaveEnumerada, codIndicadoresNewRepositorioMetas));

                                }
                                else
                                {

                                    // Item codes are quoted after doubling any single quote, as
                                    // with the other literal values in this class.
                                    stFiltro.AppendLine((fazerJoin ? " OR " : "") + " (CodAgrupamento " + operadorSql + string.Join(",", listaItensConsulta.Select(x => "'" + TrataAspasSQL(x.CodItem) + "'").ToList()) + ") ");
                                    stFiltro.AppendLine(RetornaFiltroRepositorioMetasAgrupamentos(chaveEnumerada, codIndicadoresNewRepositorioMetas));
                                }


                                // Appended after any separator written by a cost-centre or period
                                // branch for the same filter.
                                condicaoSql += stFiltro.ToString();

                                fazerJoin = true;
                            }

                        }
                    }

                    // Only a non-blank fragment produces an entry; for cost-centre and period
                    // fragments ChaveAgrupamento stays 0 because only the generic block sets
                    // chaveEnumerada.
                    if (!string.IsNullOrWhiteSpace(condicaoSql))
                        mvFiltrosIndicadorMetasValores.Add(new MV_FiltrosIndicadorMetasValores { CondicaoSql = condicaoSql, ChaveAgrupamento = chaveEnumerada, Operador = filtro.Operacao.GetValueOrDefault() == OperacaoFiltrosParametros.DiferenteDe ? Operador.E : Operador.Ou });
                }
            }

            return mvFiltrosIndicadorMetasValores;
        }

        /// <summary>
        /// Returns the clause that ties a fragment to the goal's grouping row, e.g. key 3 and goal
        /// 10 give "AND CodIndicadoresNewRepositorioMetasAgrupamentos = (SELECT Cod FROM
        /// TAB_IndicadoresNewRepositorioMetasAgrupamentos WHERE TipoAgrupamento = 3 AND
        /// CodIndicadoresNewRepositorioMetas = 10) )"; the final ")" closes the parenthesis the
        /// caller opened before CodAgrupamento, and both numbers are written unquoted.
        /// </summary>
        private string RetornaFiltroRepositorioMetasAgrupamentos(int chaveEnumerada, int codIndicadoresNewRepositorioMetas)
        {
            StringBuilder stSql = new StringBuilder();

            stSql.Clear();

            stSql.AppendLine("    AND CodIndicadoresNewRepositorioMetasAgrupamentos = ( ");
            stSql.AppendLine("                                                          SELECT Cod ");
            stSql.AppendLine("                                                          FROM TAB_IndicadoresNewRepositorioMetasAgrupamentos ");
            stSql.AppendLine(string.Format("                                                         WHERE TipoAgrupamento = {0} ", chaveEnumerada));
            stSql.AppendLine(string.Format("                                                         AND CodIndicadoresNewRepositorioMetas = {0} ", codIndicadoresNewRepositorioMetas));
            stSql.AppendLine("                                                        ) ");
            stSql.AppendLine(" ) ");

            return stSql.ToString();
        }


        /// <summary>
        /// Reads the row's period boxes and compares the goal's DataInicial and DataFinal columns,
        /// converting each date with SQL Server style 103 (dd/mm/yyyy); blank boxes give no clause,
        /// so two blanks return an empty string.
        /// </summary>
        private string RetornaFiltroPeriodoIndicadoresMetasValores(ListViewDataItem listViewItem)
        {

            var dataInicial = ((TextBox)listViewItem.FindControl("txtCampoPeriodoDataInicial")).Text;
            var dataFinal = ((TextBox)listViewItem.FindControl("txtCampoPeriodoDataFinal")).Text;

            var stPeriodo = string.Empty;

            if (!string.IsNullOrWhiteSpace(dataInicial))
                stPeriodo = " DataInicial >= CONVERT(DATETIME, '" + TrataAspasSQL(FormatHelper.Data(dataInicial)) + "', 103) ";

            if (!string.IsNullOrWhiteSpace(dataFinal))
            {
                // AND is written only when a start-date clause exists, so an end date alone gives
                // just the DataFinal clause.
                if (!string.IsNullOrWhiteSpace(stPeriodo))
                    stPeriodo += " AND ";

                stPeriodo += " DataFinal <= CONVERT(DATETIME, '" + TrataAspasSQL(FormatHelper.Data(dataFinal)) + "', 103) ";
            }

            return stPeriodo;
        }

        /// <summary>
        /// Builds the cost-centre fragment for indicator goals from the value list linked to the
        /// row's index in CentrosCustoGridItens; any exception while looking it up returns an empty
        /// string, and an empty or missing list also returns empty.
        /// </summary>
        private string RetornaFiltroCentrosCustoIndicadoresMetasValores(ListViewDataItem listViewItem, int chaveEnumerada, TAB_FiltrosParametrosPersonalizados tabFiltroParametrosPersonalizados, MV_FiltrosParametrosPersonalizadosListView mvFiltrosParametrosPersonalizados, int codIndicadoresNewRepositorioMetas)
        {
            var listaItensConsulta = new List<MV_CentrosCusto>();

            var stFiltro = new StringBuilder();

            stFiltro.Clear();

            try
            {
                listaItensConsulta = mvFiltrosParametrosPersonalizados.CentrosCustoGridItens.Where(x =>
                                    x.ListViewDataItemIndex == listViewItem.DataItemIndex)
                                    .Select(x => x.ValoresCentrosCusto).FirstOrDefault();
            }
            catch (Exception)
            {
                return string.Empty;
            }

            if (listaItensConsulta != null && listaItensConsulta.Count > 0)
            {

                // Without an operation Igual is used, which for this component gives " in ( ",
                // closed by the ") " after the codes.
                var operadorSql = RetornaOperacaoSQL(tabFiltroParametrosPersonalizados.Operacao.GetValueOrDefault(OperacaoFiltrosParametros.Igual), tabFiltroParametrosPersonalizados.Componente);
                // Only codes greater than zero are listed, each quoted; the subquery line then
                // ties the fragment to the goal's cost-centre grouping.
                stFiltro.AppendLine(" (CodAgrupamento " + operadorSql.ToString() + " " + string.Join(",", listaItensConsulta.Where(x=> x.CodCentrosCusto > 0).Select(x => "'" + x.CodCentrosCusto.ToString() + "'").ToList()) + ") ");
                stFiltro.AppendLine(RetornaFiltroRepositorioMetasAgrupamentos(chaveEnumerada, codIndicadoresNewRepositorioMetas));
            }

            return stFiltro.ToString();
        }

        /// <summary>
        /// Builds the condition for one filter value. The neutral result is "1 = 1 ", which keeps a
        /// WHERE or AND chain valid when nothing is filtered, or an empty string when retornaVazio
        /// is set, and it is returned whenever a branch produces no condition.
        /// </summary>
        public string RetornaFiltroPersonalizado(string filtroAlias, MV_ValoresComponentes filtroParametroPersonalizado, bool retornaVazio = false, MV_RelatorioPersonalizado relatorioPersonalizado = null)
        {
            var condicao = retornaVazio ? string.Empty : "1 = 1 ";

            // For a report opened from an existing menu screen, the keys of relatorioPersonalizado
            // replace every filter and no label is recorded, e.g. keys 4 and 9 give "alias in
            // (4,9) ".
            if (relatorioPersonalizado?.Finalidade == GeradorRelatoriosFinalidade.TelaMenuExistente)
            {
                condicao = filtroAlias + " in (" + string.Join(",", relatorioPersonalizado.Chave) + ") ";
                return condicao;
            }

            if (filtroParametroPersonalizado != null)
            {
                // Validation name from the description with spaces removed and passed through
                // TextoHelper.RemoveAcentos, matching the name the screen-reading method uses.
                var campoTela = TextoHelper.RemoveAcentos(filtroParametroPersonalizado.Descricao.Replace(" ", ""));
                var valorCampo = string.Empty;
                var valorDescricaoCampo = string.Empty;
                var componentes = new Componentes(_db);

                switch (filtroParametroPersonalizado.Componente)
                {
                    case ComponenteFiltrosParametros.Checkbox:

                        // An optional checkbox filters only when ticked; a mandatory one always
                        // filters, comparing with 1 or 0, e.g. ticked with Igual gives "alias = 1
                        // ".
                        var isChecked = ConversorHelper.Bool(filtroParametroPersonalizado.Valor);

                        if (!filtroParametroPersonalizado.Opcional || (filtroParametroPersonalizado.Opcional && isChecked))
                        {
                            valorCampo = isChecked.ToString();
                            valorDescricaoCampo = filtroParametroPersonalizado.ValorDescricao;

                            condicao = filtroAlias + RetornaOperacaoSQL(filtroParametroPersonalizado.Operacao.GetValueOrDefault(OperacaoFiltrosParametros.Igual), filtroParametroPersonalizado.Componente) + (isChecked ? "1" : "0") + " ";
                        }

                        break;
                    case ComponenteFiltrosParametros.Data:

                        // Automatic routines skip single dates entirely, leaving the neutral
                        // condition and no label.
                        if (!filtroParametroPersonalizado.RotinasAutomaticas)
                        {
                            valorCampo = filtroParametroPersonalizado.Valor;

                            if (!filtroParametroPersonalizado.Opcional && string.IsNullOrWhiteSpace(valorCampo)) throw new RegraDeNegocioException("Data não informada.", new AttributeValidation { Name = campoTela });

                            if (!string.IsNullOrWhiteSpace(valorCampo))
                            {
                                // The date formatted by FormatHelper.Data serves as both the label
                                // and the literal converted with style 103 in the condition.
                                valorDescricaoCampo = FormatHelper.Data(valorCampo);
                                condicao = filtroAlias + RetornaOperacaoSQL(filtroParametroPersonalizado.Operacao.GetValueOrDefault(OperacaoFiltrosParametros.Igual), filtroParametroPersonalizado.Componente) + "CONVERT(DATETIME, '" +
                                          TrataAspasSQL(valorDescricaoCampo) + "', 103) ";
                            }
                        }

                        break;
                    case ComponenteFiltrosParametros.Periodo:

                        #region Período

                        var pesquisaCampo = string.Empty;
                        var dataInicial = string.Empty;

                        if (filtroParametroPersonalizado.Valor.Contains("#"))
                        {
                            valorCampo = filtroParametroPersonalizado.Valor.Split('#')[0];
                            valorDescricaoCampo = filtroParametroPersonalizado.Valor.Split('#')[1];
                        }
                        else
                        {
                            var indicadoresBS = new Indicadores.Indicadores(_db);

                            indicadoresBS.AjustaDataPorPeriodoDeAtualizacao(ref valorCampo, ref valorDescricaoCampo, EnumHelper.RetornaEnum<PeriodoAtualizacaoGrafico>(filtroParametroPersonalizado.Valor), PeriodoTipo.Fixo);
                        }
                        // Mandatory periods need both ends after resolution; the errors name the
                        // same fields as the screen-reading method.
                        if (!filtroParametroPersonalizado.Opcional)
                        {
                            if (string.IsNullOrWhiteSpace(valorCampo))
                                throw new RegraDeNegocioException("Data inicial do período não informada.", new AttributeValidation { Name = campoTela + "DataInicial" });

                            if (string.IsNullOrWhiteSpace(valorDescricaoCampo))
                                throw new RegraDeNegocioException("Data final do período não informada.", new AttributeValidation { Name = campoTela + "DataFinal" });
                        }

                        // Start and end give "alias >= CONVERT(DATETIME, 's', 103)  AND alias <=
                        // CONVERT(DATETIME, 'e', 103) "; with only one end, only its clause is
                        // built.
                        if (!string.IsNullOrWhiteSpace(valorCampo))
                            pesquisaCampo = filtroAlias + " >= CONVERT(DATETIME, '" + TrataAspasSQL(FormatHelper.Data(valorCampo)) + "', 103) ";

                        if (!string.IsNullOrWhiteSpace(valorDescricaoCampo))
                        {
                            if (!string.IsNullOrWhiteSpace(pesquisaCampo))
                                pesquisaCampo += " AND ";

                            pesquisaCampo += filtroAlias + " <= CONVERT(DATETIME, '" +
                                            TrataAspasSQL(FormatHelper.Data(valorDescricaoCampo)) + "', 103) ";
                        }

                        // The condition is replaced only when a clause was built, so a blank
                        // optional period keeps the neutral condition.
                        if (!string.IsNullOrWhiteSpace(pesquisaCampo))
                            condicao = pesquisaCampo;

                        // The label reads "De s a e", "A partir de s" or "Até e" depending on
                        // which ends are present, and stays empty with neither.
                        if (!string.IsNullOrWhiteSpace(valorCampo) && !string.IsNullOrWhiteSpace(valorDescricaoCampo))
                            dataInicial = "De " + FormatHelper.Data(valorCampo) + " a " + FormatHelper.Data(valorDescricaoCampo);
                        else if (!string.IsNullOrWhiteSpace(valorCampo))
                            dataInicial = "A partir de " + FormatHelper.Data(valorCampo);
                        else if (!string.IsNullOrWhiteSpace(valorDescricaoCampo))
                            dataInicial = "Até " + FormatHelper.Data(valorDescricaoCampo);

                        valorDescricaoCampo = dataInicial;

                        #endregion


                        break;
                    case ComponenteFiltrosParametros.RadioButton:

                        // The selected value is quoted after doubling single quotes, e.g. "A" with
                        // Igual gives "alias = 'A' ".
                        valorCampo = filtroParametroPersonalizado.Valor;

                        if (!string.IsNullOrWhiteSpace(valorCampo))
                        {
                            valorDescricaoCampo = filtroParametroPersonalizado.ValorDescricao;

                            condicao = filtroAlias + RetornaOperacaoSQL(filtroParametroPersonalizado.Operacao.GetValueOrDefault(OperacaoFiltrosParametros.Igual), filtroParametroPersonalizado.Componente) + "'" + TrataAspasSQL(valorCampo) + "'" + " ";
                        }

                        break;
                    case ComponenteFiltrosParametros.Texto:

                        valorCampo = filtroParametroPersonalizado.Valor;

                        var multiplaEscolha = filtroParametroPersonalizado.MultiplaEscolha;
                        var listaFiltro = new List<MV_ListaItens>();
                        var mensagemErro = "Valor não informado.";

                        // In multiple selection the stored comma list is split and each part
                        // converted by type; in single selection the whole value is one item.
                        if (multiplaEscolha)
                        {
                            if (!string.IsNullOrWhiteSpace(filtroParametroPersonalizado.Valor))
                            {
                                mensagemErro = "Nenhum item informado.";
                                var itensAdd = filtroParametroPersonalizado.Valor.Split(',').ToList();

                                foreach (string itemAdd in itensAdd)
                                {
                                    var valores = RetornaValoresFiltrosTexto(filtroParametroPersonalizado.TipoCampo, itemAdd);

                                    listaFiltro.Add(new MV_ListaItens()
                                    {
                                        CodItem = valores.ValorCampo,
                                        DescricaoItem = valores.ValorFiltro
                                    });
                                }
                            }
                        }
                        else
                        {
                            if (!string.IsNullOrWhiteSpace(valorCampo))
                            {
                                var valores = RetornaValoresFiltrosTexto(filtroParametroPersonalizado.TipoCampo, valorCampo);

                                listaFiltro.Add(new MV_ListaItens()
                                {
                                    CodItem = valores.ValorCampo,
                                    DescricaoItem = valores.ValorFiltro
                                });
                            }
                        }

                        // A mandatory text field with no items fails here.
                        if (!filtroParametroPersonalizado.Opcional && listaFiltro.Count == 0)
                            throw new RegraDeNegocioException(mensagemErro, new AttributeValidation { Name = campoTela });

                        if (listaFiltro.Count > 0)
                        {
                            valorDescricaoCampo =
                                string.Join(",",
                                    listaFiltro.Select(x => { return x.DescricaoItem; })
                                          .ToList()
                                          .ToArray());

                            // The multiple flag selects " in ( " and the closing " ) " together,
                            // e.g. Alfanumerico "a,b" gives "alias in ( 'a','b' ) ", while a
                            // single Inteiro 5 gives "alias = 5 " with no quotes.
                            condicao = filtroAlias + RetornaOperacaoSQL(filtroParametroPersonalizado.Operacao.GetValueOrDefault(OperacaoFiltrosParametros.Igual), filtroParametroPersonalizado.Componente, multiplaEscolha) + string.Join(",",
                                                         listaFiltro.Select(x => { return x.CodItem.ToString(); })
                                                               .ToList()
                                                               .ToArray()) + (multiplaEscolha ? " ) " : " ");
                        }
                        
                        break;
                    case ComponenteFiltrosParametros.ListaCentrosCusto:

                        // The value is the JSON list written by the screen-reading method; a
                        // mandatory field with a null or empty list fails with the field name
                        // "CodCentrosCusto".
                        var listaCC = JsonHelper.DeserializeObject<List<MV_CentrosCusto>>(filtroParametroPersonalizado.Valor);

                        if (!filtroParametroPersonalizado.Opcional)
                            if (listaCC == null || listaCC.Count == 0)
                                throw new RegraDeNegocioException("Nenhum item informado.", new AttributeValidation { Name = "CodCentrosCusto" });
                       
                        if (listaCC != null && listaCC.Count > 0)
                        {
                            // filtroAlias may carry one or two comma-separated columns: one gives
                            // a plain code list, two give cost-centre and sub cost-centre pairs
                            // through RetornaSQLCentrosCusto, and any other count leaves the
                            // neutral condition and no label.
                            var aliases = filtroAlias.Split(',').ToList();
                            if(aliases.Count() == 1)
                            {
                                // Only codes greater than zero are listed, while the label lists
                                // the descriptions of every entry.
                                condicao = aliases[0] + RetornaOperacaoSQL(filtroParametroPersonalizado.Operacao.GetValueOrDefault(OperacaoFiltrosParametros.Igual), filtroParametroPersonalizado.Componente) + string.Join(",", listaCC.Where(x=>x.CodCentrosCusto > 0).Select(x => "'" + x.CodCentrosCusto.ToString() + "'").ToList()) + " ) ";

                                valorDescricaoCampo = string.Join(",", listaCC.Select(x => x.DescricaoCentrosCusto).ToList());
                            }
                            else if(aliases.Count() == 2)
                            {
                                // The pair conditions are wrapped in parentheses so their ORs stay
                                // grouped when the caller joins this condition with AND.
                                var condicaoSQL = RetornaSQLCentrosCusto(aliases, listaCC, filtroParametroPersonalizado.Operacao.GetValueOrDefault(OperacaoFiltrosParametros.Igual));
                                if (!string.IsNullOrWhiteSpace(condicaoSQL))
                                    condicao = "(" + condicaoSQL + ") ";
                                // A sub cost centre adds its description after " - " when its code
                                // is positive, e.g. "Vendas - Norte".
                                valorDescricaoCampo = string.Join(",", listaCC.Select(x => x.DescricaoCentrosCusto + (x.CodSubCentrosCusto > 0 ? " - " + x.DescricaoSubCentrosCusto : "")).ToList());
                            }
                        }                       

                        break;
                    case ComponenteFiltrosParametros.ListaCRMProdutos:

                        // CRM product codes serve as their own label, and each code is quoted in
                        // the in-list.
                        valorCampo = filtroParametroPersonalizado.Valor;
                        valorDescricaoCampo = valorCampo;

                        if (!filtroParametroPersonalizado.Opcional && string.IsNullOrWhiteSpace(valorCampo)) throw new RegraDeNegocioException("Produto não informado.", new AttributeValidation { Name = "Produto" });

                        if (!string.IsNullOrWhiteSpace(valorCampo))
                            condicao = filtroAlias + RetornaOperacaoSQL(filtroParametroPersonalizado.Operacao.GetValueOrDefault(OperacaoFiltrosParametros.Igual), filtroParametroPersonalizado.Componente) + string.Join(",", valorCampo.Split(',').Select(x => "'" + TrataAspasSQL(x) + "'").ToArray()) + " ) ";

                        break;
                    default:

                        var valorTratadoCampo = filtroParametroPersonalizado.Valor;

                        // A value starting with "[{" is the JSON form stored when the row's grid
                        // had items; it is split into comma lists of codes and descriptions, and
                        // the passed-in object is changed in place.
                        if (valorTratadoCampo.StartsWith("[{"))
                        {
                            filtroParametroPersonalizado.Valor = string.Join(",", JsonHelper
                                .DeserializeObject<List<MV_ListaItens>>(valorTratadoCampo).Select(x => x.CodItem)
                                .ToArray());

                            filtroParametroPersonalizado.ValorDescricao = string.Join(",", JsonHelper
                                .DeserializeObject<List<MV_ListaItens>>(valorTratadoCampo).Select(x => x.DescricaoItem)
                                .ToArray());
                        }

                        List<string> listaAux = null;
                        List<string> listaAuxDescricao = null;
                        List<string> strListaAuxCampoAuxiliar = null;
                        List<string> strListaAuxDescricaoCampoAuxiliar = null;

                        if (!string.IsNullOrWhiteSpace(filtroParametroPersonalizado.Valor))
                            listaAux = filtroParametroPersonalizado.Valor.Split(',').ToList();

                        if (!string.IsNullOrWhiteSpace(filtroParametroPersonalizado.ValorDescricao))
                            listaAuxDescricao = filtroParametroPersonalizado.ValorDescricao.Split(',').ToList();

                        // Auxiliary inscription values are read only when the record enables
                        // CarregarInscricoesCliente.
                        if (ConversorHelper.Bool(filtroParametroPersonalizado.CarregarInscricoesCliente))
                        {
                            if (!string.IsNullOrWhiteSpace(filtroParametroPersonalizado.ValorCampoAuxiliar))
                                strListaAuxCampoAuxiliar = filtroParametroPersonalizado.ValorCampoAuxiliar.Split(',').ToList();
                            if (!string.IsNullOrWhiteSpace(filtroParametroPersonalizado.ValorDescricaoCampoAuxiliar))
                                strListaAuxDescricaoCampoAuxiliar = filtroParametroPersonalizado.ValorDescricaoCampoAuxiliar.Split(',').ToList();
                        }

                        // A mandatory list with no codes fails here.
                        if (!filtroParametroPersonalizado.Opcional && (listaAux == null || listaAux.Count == 0))
                            throw new RegraDeNegocioException("Nenhum item informado.", new AttributeValidation { Name = campoTela });

                        if (listaAux != null && listaAux.Count > 0)
                        {
                            // The label uses the descriptions when there are any and the codes
                            // otherwise.
                            valorDescricaoCampo = listaAuxDescricao != null && listaAuxDescricao.Count > 0
                                ? string.Join(",", listaAuxDescricao.Select(x => { return x; }).ToList().ToArray())
                                : string.Join(",", listaAux.Select(x => { return x; }).ToList().ToArray());

                            // Product groups are converted to integers through ConversorHelper.Int
                            // before quoting; unlike the indicator path, no child groups are added
                            // here.
                            if (filtroParametroPersonalizado.Componente == ComponenteFiltrosParametros.ListaProdutosGrupos)
                            {
                                Grupo grupoBs = new Grupo();
                                List<int> listaGrupos = new List<int>();

                                foreach (var grupoPesquisado in listaAux)
                                {
                                    listaGrupos.Add(ConversorHelper.Int(grupoPesquisado));
                                }

                                condicao = filtroAlias + RetornaOperacaoSQL(filtroParametroPersonalizado.Operacao.GetValueOrDefault(OperacaoFiltrosParametros.Igual), filtroParametroPersonalizado.Componente) + string.Join(",", listaGrupos.Select(x => { return "'" + x.ToString() + "'"; })
                                     .ToList()
                                     .ToArray()) + " ) ";
                            }
                            else
                            {
                                // Codes are quoted after doubling single quotes, e.g. codes 1 and
                                // 2 with Igual give "alias in ( '1','2' ) ".
                                condicao = filtroAlias + RetornaOperacaoSQL(filtroParametroPersonalizado.Operacao.GetValueOrDefault(OperacaoFiltrosParametros.Igual), filtroParametroPersonalizado.Componente) + string.Join(",", listaAux.Select(x => { return "'" + TrataAspasSQL(x) + "'"; })
                                     .ToList()
                                     .ToArray()) + " ) ";

                                // Adds an inscription clause on the same table prefix: the regular
                                // expression keeps the alias up to its first dot, so
                                // "n.CodClientes" with auxiliary value 7 adds " AND
                                // n.CodClientesInscricoes in ( '7' ) ", and an alias without a dot
                                // gives the bare column name.
                                if (ConversorHelper.Bool(filtroParametroPersonalizado.CarregarInscricoesCliente) && strListaAuxCampoAuxiliar != null)
                                {
                                    if (strListaAuxCampoAuxiliar.Count > 0)
                                        condicao = condicao + " AND " +
                                            System.Text.RegularExpressions.Regex.Match(filtroAlias, "^[^.]*\\.").Value +
                                            "CodClientesInscricoes" + RetornaOperacaoSQL(filtroParametroPersonalizado.Operacao.GetValueOrDefault(OperacaoFiltrosParametros.Igual), filtroParametroPersonalizado.Componente) + string.Join(",", strListaAuxCampoAuxiliar.Select(x => { return "'" + TrataAspasSQL(x) + "'"; })
                                            .ToList()
                                            .ToArray()) + " ) ";
                                }
                            }
                        }

                        break;
                }

                // The label is recorded only when a description was built, so unticked optional
                // checkboxes and blank optional fields leave _filtros unchanged.
                if (!string.IsNullOrWhiteSpace(valorDescricaoCampo))
                    _filtros.Add(new MV_Filtros { Campo = filtroParametroPersonalizado.Descricao + ": ", Valor = valorDescricaoCampo });
            }

            return condicao;
        }
    }
}
