/*
 * Fills Telerik RadComboBox controls with choice lists drawn through db: configured stock types,
 * price tables, active users, CRM responsible users, goal periods for one year, product similarity
 * groups, document messages, transporters and client activities. Most methods gather code and
 * description pairs from configuration, a LINQ query, raw SQL or a generated period list, then
 * pass them to a MontaComboBox overload on the control along with the blank-row and checkbox
 * flags. Price tables get their SQL from the private MontaSQLTabelasPrecosEmpresa, which reads the
 * session user's code. When allowed, cost entries are appended after the query rows.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.Linq;
using Telerik.Web.UI;
using Evvavex.Util;
using RCB = Telerik.Web.UI.RadComboBox;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public partial class RadComboBox
    {
        /// <summary>
        /// Lists the configured stock type names of slots 1 to 15. With checkboxes on, it can
        /// pre-check one slot; a tipoEstoqueMarcado of 0 or less checks nothing.
        /// </summary>
        public void MontaComboBoxTipoEstoque(RCB radComboBox, bool branco = false, bool mostraCheckBox = false, int tipoEstoqueMarcado = 0)
        {
            // Keys stay the slot numbers even when earlier slots are empty, so if only slots 1 and
            // 4 are filled the items carry 1 and 4, never renumbered 1 and 2.
            IDictionary<int, string> lookUpTablesDictionary = new Dictionary<int, string>();

            // Null or empty names are skipped, but a name of only spaces passes and shows as an
            // item.
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque1)) lookUpTablesDictionary.Add(1, db.ConfGeral.TipoEstoque1);
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque2)) lookUpTablesDictionary.Add(2, db.ConfGeral.TipoEstoque2);
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque3)) lookUpTablesDictionary.Add(3, db.ConfGeral.TipoEstoque3);
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque4)) lookUpTablesDictionary.Add(4, db.ConfGeral.TipoEstoque4);
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque5)) lookUpTablesDictionary.Add(5, db.ConfGeral.TipoEstoque5);
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque6)) lookUpTablesDictionary.Add(6, db.ConfGeral.TipoEstoque6);
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque7)) lookUpTablesDictionary.Add(7, db.ConfGeral.TipoEstoque7);
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque8)) lookUpTablesDictionary.Add(8, db.ConfGeral.TipoEstoque8);
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque9)) lookUpTablesDictionary.Add(9, db.ConfGeral.TipoEstoque9);
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque10)) lookUpTablesDictionary.Add(10, db.ConfGeral.TipoEstoque10);
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque11)) lookUpTablesDictionary.Add(11, db.ConfGeral.TipoEstoque11);
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque12)) lookUpTablesDictionary.Add(12, db.ConfGeral.TipoEstoque12);
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque13)) lookUpTablesDictionary.Add(13, db.ConfGeral.TipoEstoque13);
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque14)) lookUpTablesDictionary.Add(14, db.ConfGeral.TipoEstoque14);
            if (!String.IsNullOrEmpty(db.ConfGeral.TipoEstoque15)) lookUpTablesDictionary.Add(15, db.ConfGeral.TipoEstoque15);

            radComboBox.MontaComboBox(lookUpTablesDictionary, branco, mostraCheckBox);

            // Pre-checking applies only in checkbox mode; without checkboxes tipoEstoqueMarcado is
            // ignored.
            if (mostraCheckBox)
            {
                if (tipoEstoqueMarcado > 0)
                {
                    // Items carry their slot number as value, so the item is found by that value
                    // rather than by its position in the list. For example, 3 checks slot 3.
                    RadComboBoxItem itemMarcado = radComboBox.Items.FindItemByValue(tipoEstoqueMarcado.ToString());

                    // An empty slot has no item, so nothing is checked.
                    if (itemMarcado != null)
                        itemMarcado.Checked = true;
                }
            }
        }

        /// <summary>
        /// Loads active price tables from SQL, limited to codEmpresas when given. If requested and
        /// permitted, it then appends cost entries that are not table rows.
        /// </summary>
        public void MontaComboBoxTabelasPreco(RCB radComboBox, bool branco = false, bool mostraCheckBox = false, List<int> codEmpresas = null, bool mostraCustos = false)
        {
            // The company codes become a comma list, so [1, 5] gives "1,5". A null or empty list
            // gives an empty string, which drops the company filter entirely.
            var empresas = codEmpresas != null && codEmpresas.Any()
                ? $"{string.Join(",", codEmpresas)}"
                : string.Empty;

            string sqlTabelasPrecos = MontaSQLTabelasPrecosEmpresa(empresas);

            // The result table is named tab. Cod becomes each item's value and Descricao its text.
            radComboBox.MontaComboBox(db.GerarTabela(sqlTabelasPrecos, "tab"), branco, mostraCheckBox, "Cod", "Descricao");

            // Both mostraCustos and the user's MostraCusto permission, read through
            // ConversorHelper.Bool, must be true; otherwise no cost entry is added.
            if (mostraCustos && Evvavex.Util.ConversorHelper.Bool(db.UsuarioPermissoes.MostraCusto))
            {
                // The cost entries carry the fixed values 99 and 98 as item values, and they are
                // added after the query rows.
                radComboBox.Items.Add(new RadComboBoxItem("[Custo]", "99"));
                radComboBox.Items.Add(new RadComboBoxItem("[Custo Médio]", "98"));

                // The Custo Bruto entry, value 97, is offered only when the session client code is
                // one of the three listed here.
                if (db.SessionUser.CodigoCliente == 1740
                    || db.SessionUser.CodigoCliente == 1198
                    || db.SessionUser.CodigoCliente == 2763)
                {
                    radComboBox.Items.Add(new RadComboBoxItem("[Custo Bruto]", "97"));
                }

                // Custo Reposição, value 99999, is always the last item when cost entries are
                // shown.
                radComboBox.Items.Add(new RadComboBoxItem("[Custo Reposição]", "99999"));
            }
        }

        /// <summary>
        /// Builds T-SQL that returns active price tables, those whose Inativo is null or 0. A table
        /// is dropped when the session user, directly or through a user group, has a row for it in
        /// TAB_UsuariosProdutosPrecosTipos.
        /// </summary>
        private string MontaSQLTabelasPrecosEmpresa(string codEmpresas)
        {
            string cmdSQL = string.Empty;

            cmdSQL = "  Select distinct ppt.Cod, " + Environment.NewLine;
            cmdSQL += " ppt.Descricao " + Environment.NewLine;
            cmdSQL += " From TAB_ProdutosPrecosTipos ppt " + Environment.NewLine;
            // The LEFT JOIN keeps tables with no company link. A table linked to several companies
            // comes back once per link, and distinct collapses the repeats.
            cmdSQL += " LEFT JOIN TAB_ProdutosPrecosTiposEmpresas pte on pte.CodProdutosPrecosTipos = ppt.cod " + Environment.NewLine;
            cmdSQL += " Where isnull(ppt.Inativo, 0) = 0 " + Environment.NewLine;

            // With companies given, a table passes if its company link is null or 0 or matches one
            // of them. codEmpresas is pasted into the IN list as is, so it must be a comma list of
            // numbers.
            if (!string.IsNullOrWhiteSpace(codEmpresas))
                cmdSQL += " And (isnull(pte.codEmpresas, 0) = 0 OR isnull(pte.codEmpresas, 0) in ( " + codEmpresas + ")) " + Environment.NewLine;

            // The user and group exclusion applies whether or not a company filter was added.
            cmdSQL += " And ppt.Cod not in (Select up.CodProdutosPrecosTipos " + Environment.NewLine;
            cmdSQL += "                     From TAB_UsuariosProdutosPrecosTipos up " + Environment.NewLine;
            cmdSQL += "                     Left Outer Join TAB_UsuariosGruposUsuarios ug on ug.CodUsuariosGrupos = up.CodUsuariosGrupos " + Environment.NewLine;
            // The session user's code is written into the text twice: once to match the user's own
            // rows and once to match rows of groups the user belongs to.
            cmdSQL += "                     Where (up.CodUsuarios = " + db.SessionUser.Cod.ToString() + " Or " + Environment.NewLine;
            cmdSQL += "                            ug.CodUsuarios= " + db.SessionUser.Cod.ToString() + ")) " + Environment.NewLine;
            cmdSQL += " Order By Descricao ";

            return cmdSQL;
        }

        /// <summary>
        /// Lists only active users, ordered by description, with Cod as each item's value.
        /// </summary>
        public void MontaComboBoxUsuarios(RCB radComboBox, bool branco = false, bool mostraCheckBox = false)
        {
            var queryUsuarios = from user in db.TAB_Usuarios
                                where user.Ativo == true
                                orderby user.Descricao
                                select new { Cod = user.Cod, Descricao = user.Descricao };

            radComboBox.MontaComboBox(queryUsuarios.ToList(), x => x.Cod, y => y.Descricao, branco, mostraCheckBox);
        }

        /// <summary>
        /// Permissao.QueryUsuariosHabilitadosCRM picks the users, told whether to apply the
        /// visibility permission check. The control then gets a Tabela attribute holding the type
        /// name TAB_Contatos.
        /// </summary>
        public void MontaComboUsuariosResponsavelCRM(RCB drlCodUsuariosResponsavelCRM, bool branco = false, bool verificaPermissaoVisualizaoUsuariosCRM = true, bool mostraCheckBox = false)
        {
            Permissao cPermissao = new Permissao(db);

            var usuariosCRM = cPermissao.QueryUsuariosHabilitadosCRM(verificaPermissaoVisualizaoUsuariosCRM);

            // This overload takes blank-row, value field, text field and checkbox, in that order.
            drlCodUsuariosResponsavelCRM.MontaComboBox(usuariosCRM.ToList(),
                                                       branco,
                                                       "Cod",
                                                       "Descricao",
                                                       mostraCheckBox);

            drlCodUsuariosResponsavelCRM.Attributes.Add("Tabela", typeof(TAB_Contatos).Name);
        }

        /// <summary>
        /// Lists the periods of one year for the goals of one repository. The period format follows
        /// the date grouping derived from the repository's data source and grouping type.
        /// </summary>
        public void MontaComboBoxPeriodosIndicadoresRepositorioMetas(RCB drlCodIndicadoresRepositorioMetas, int codRepositorioMetas, int ano, bool branco)
        {
            // Find gives null for an unknown code, and the next line reads FonteDados from the
            // result, so codRepositorioMetas must exist.
            TAB_IndicadoresNewRepositorioMetas cTIIRM = db.TAB_IndicadoresNewRepositorioMetas.Find(codRepositorioMetas);
            // The stored FonteDados is turned into the FonteDados enum from its string form
            // through EnumHelper.RetornaEnum.
            Indicadores.FonteDados fonte = ((ERP.Dominio.RegrasDeNegocio.Indicadores.FonteDados)Evvavex.Util.EnumHelper.RetornaEnum<ERP.Dominio.RegrasDeNegocio.Indicadores.FonteDados>(cTIIRM.FonteDados.ToString()));

            int agrupamento = Convert.ToInt32(cTIIRM.TipoAgrupamento);

            RegrasDeNegocio.Indicadores.Indicadores indicadores = new RegrasDeNegocio.Indicadores.Indicadores(db);

            TipoPeriodoData tipoPeriodoData = indicadores.VerificaTipoDoAgrupamentoDeData(fonte, agrupamento);

            Dictionary<string, string> lista = new Dictionary<string, string>();

            // With ano of 0 or less no period is built, and the combo gets an empty list.
            if (ano > 0)
            {
                DateTime dataInicioConsulta = new DateTime(ano, 1, 1);
                DateTime dataFimConsulta = new DateTime(ano, 12, 31);

                String periodo = string.Empty;

                switch (tipoPeriodoData)
                {
                    case TipoPeriodoData.DataDia:
                        // Every day of the year becomes one item, with text and value both the
                        // short date in the current culture; 2024 gives 366 items.
                        System.Collections.ArrayList arrayListDias = Evvavex.Util.DateHelper.GeraIntervaloDatasArray(Evvavex.Util.DateHelper.TipoDeIntervaloData.Dias, dataInicioConsulta, dataFimConsulta);

                        for (int i = 0; i < arrayListDias.Count; i++)
                        {
                            lista.Add(Evvavex.Util.ConversorHelper.Date(arrayListDias[i].ToString()).ToShortDateString(), Evvavex.Util.ConversorHelper.Date(arrayListDias[i].ToString()).ToShortDateString());
                        }
                        break;
                    case TipoPeriodoData.DataSemana:
                        // Weeks start on Monday, and under the FirstDay rule week 1 is the one
                        // holding 1 January. For 2023, where 1 January is a Sunday, 1 January
                        // alone is week 1 and 31 December falls in week 53, giving 01/2023 through
                        // 53/2023.
                        int semanaInicio = System.Globalization.CultureInfo.CurrentCulture.Calendar.GetWeekOfYear(dataInicioConsulta, System.Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Monday);
                        int semanaFim = System.Globalization.CultureInfo.CurrentCulture.Calendar.GetWeekOfYear(dataFimConsulta, System.Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Monday);

                        for (int i = semanaInicio; i <= semanaFim; i++)
                        {
                            // Numbers below 10 get a leading zero, so week 7 of 2023 reads
                            // 07/2023; text and value are the same.
                            periodo = (i < 10 ? "0" : "") + i.ToString() + "/" + ano.ToString();
                            lista.Add(periodo, periodo);
                        }
                        break;
                    case TipoPeriodoData.DataMes:
                        {
                            // Twelve months, 01/2024 through 12/2024 for ano 2024.
                            for (int i = 1; i <= 12; i++)
                            {
                                periodo = (i < 10 ? "0" : "") + i.ToString() + "/" + ano.ToString();
                                lista.Add(periodo, periodo);
                            }
                            break;
                        }
                    case TipoPeriodoData.DataTrimestre:
                        {
                            // Four quarters numbered 01 to 04; the third quarter of 2024 reads
                            // 03/2024.
                            for (int i = 1; i <= 4; i++)
                            {
                                periodo = (i < 10 ? "0" : "") + i.ToString() + "/" + ano.ToString();
                                lista.Add(periodo, periodo);
                            }
                            break;
                        }
                    case TipoPeriodoData.DataSemestre:
                        {
                            // Two semesters, 01 and 02 of the year.
                            for (int i = 1; i <= 2; i++)
                            {
                                periodo = (i < 10 ? "0" : "") + i.ToString() + "/" + ano.ToString();
                                lista.Add(periodo, periodo);
                            }
                            break;
                        }
                    // Any other grouping yields a single item, the year itself, for example 2024.
                    default:
                        lista.Add(ano.ToString(), ano.ToString());
                        break;
                }
            }

            // Checkboxes are always off for this list.
            drlCodIndicadoresRepositorioMetas.MontaComboBox(lista, branco, false);
        }

        /// <summary>
        /// Lists the distinct similarity group names of active products, with the name as both
        /// value and text. Products whose group is null or empty are left out.
        /// </summary>
        public void MontaComboBoxGruposSimilaridades(RCB comboBox, bool branco = false, bool mostraCheckBox = false)
        {
            var query = from prod in db.TAB_Produtos
                        where !string.IsNullOrEmpty(prod.GrupoSimilaridade) && prod.Ativo == true
                        orderby prod.GrupoSimilaridade
                        select new { Cod = prod.GrupoSimilaridade, Descricao = prod.GrupoSimilaridade };

            // Distinct comes before ToDictionary, which would throw on a repeated group name.
            comboBox.MontaComboBox(
                    query.Distinct().ToDictionary(x => x.Cod, x => x.Descricao),
                    branco,
                    mostraCheckBox);
        }

        /// <summary>
        /// Lists only messages whose Finalidade equals the given purpose, ordered by description.
        /// </summary>
        public void MontaComboBoxMensagensDocumentos(RCB comboBox, MensagensDocumentosFinalidade finalidade, bool branco = false, bool mostraCheckBox = false)
        {
            var queryMensagensDocumentos = from md in db.TAB_MensagensDocumentos
                                           where md.Finalidade == finalidade
                                           orderby md.Descricao
                                           select new { Cod = md.Cod, Descricao = md.Descricao };

            // Each message's Cod becomes the item's value.
            comboBox.MontaComboBox(queryMensagensDocumentos.ToDictionary(x => x.Cod, x => x.Descricao), branco, mostraCheckBox);
        }

        public void MontaComboBoxTransportador(RCB comboBox, Boolean branco = false, bool mostraCheckBox = false)
        {
            // Items are loaded from the RetornaTransportador web method of WS_RetornaDados.asmx,
            // with TAB_Clientes as the table argument.
            comboBox.MontaComboBoxWebService("RetornaTransportador", "~/WS_RetornaDados.asmx", "TAB_Clientes");
        }

        /// <summary>
        /// Lists all client activities by description. Here the checkbox flag defaults to true and
        /// comes before the blank-row flag, unlike the other methods, so positional callers must
        /// follow this order.
        /// </summary>
        public void MontaComboBoxAtividades(RCB radComboBox, Boolean mostraCheckBox = true, bool primeiraLinhaEmBranco = false)
        {
            var queryProdutosGrupos = from atv in db.TAB_ClientesAtividades
                                      orderby atv.Descricao
                                      select new { Cod = atv.Cod, atv.Descricao };

            // primeiraLinhaEmBranco fills the overload's blank-row slot, ahead of mostraCheckBox.
            radComboBox.MontaComboBox(
                    queryProdutosGrupos.ToList(),
                    x => x.Cod,
                    y => y.Descricao,
                    primeiraLinhaEmBranco,
                    mostraCheckBox);
        }
    }
}
