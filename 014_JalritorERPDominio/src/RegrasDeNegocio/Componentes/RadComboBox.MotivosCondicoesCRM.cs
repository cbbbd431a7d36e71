/*
 * Fills Telerik combo boxes from the shared `db` context: numbered application counts for a
 * recipe, motives of one type, payment conditions, client vehicles and CRM accounts. Most builders
 * clear or replace the items through `RadComboBoxHelper`. CRM accounts can instead be fetched on
 * demand from a web service. The `Mostra` methods put one known record into a combo so it appears
 * selected, adding the item when the current list lacks it.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using Telerik.Web.UI;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public partial class RadComboBox
    {
        #region DiagnosticosGraficoCelular

        /// <summary>
        /// Lists the choices 1..N, where N is the recipe's maximum number of applications, and
        /// optionally preselects one. A zero recipe code leaves the combo empty.
        /// </summary>
        public void MontaComboBoxNumeroAplicacoes(Telerik.Web.UI.RadComboBox drlNumeroAplicacoes, int codReceitaDiagnosticos, int numeroAplicacoes = 0)
        {
            drlNumeroAplicacoes.Items.Clear();
            drlNumeroAplicacoes.Text = string.Empty;

            if (codReceitaDiagnosticos == 0)
                return;

            // A missing recipe or a null maximum both become 0 here, because `FirstOrDefault`
            // yields null and `GetValueOrDefault` turns it into 0.
            int totalArAplicacaoReceita = db.agrotoxico_TAB_ReceitaDiagnosticos.Where(rec => rec.Cod == codReceitaDiagnosticos).Select(rec => rec.QuantidadeMaximaAplicacoes).FirstOrDefault().GetValueOrDefault();

            // A zero maximum falls back to nine choices, so the user can still pick a count.
            if (totalArAplicacaoReceita == 0)
                totalArAplicacaoReceita = 9;

            // For example, a maximum of 3 gives items "1", "2" and "3", each with matching text
            // and value.
            for (int i = 1; i <= totalArAplicacaoReceita; i++)
            {
                RadComboBoxItem item = new RadComboBoxItem()
                {
                    Text = i.ToString(),
                    Value = i.ToString()
                };
                drlNumeroAplicacoes.Items.Add(item);
            }

            // Selects only a value that exists in the list; asking for 5 when the maximum is 3
            // leaves nothing selected.
            if (numeroAplicacoes > 0)
            {
                RadComboBoxItem itemAplicacao = drlNumeroAplicacoes.Items.FindItemByValue(numeroAplicacoes.ToString());
                if (itemAplicacao != null)
                {
                    itemAplicacao.Selected = true;
                }
            }
        }

        #endregion DiagnosticosGraficoCelular

        #region Motivos

        public void MontaComboBoxMotivos(Telerik.Web.UI.RadComboBox radComboBox, TipoDeMotivo tipoDeMotivo, bool primeiraLinhaEmBranco = false)
        {
            // Reads without change tracking and orders by code, so the item order follows `Cod`.
            var listaTAB_Motivos = db.TAB_Motivos.Where(mot => mot.Tipo == tipoDeMotivo).OrderBy(mot => mot.Cod).AsNoTracking().ToList();

            RadComboBoxHelper<TAB_Motivos>.MontaComboBox(radComboBox, listaTAB_Motivos, x => x.Cod, y => y.Descricao, primeiraLinhaEmBranco);
        }

        #endregion Motivos

        #region Condições de Pagamento

        public void MontaComboBoxCondicoes(Telerik.Web.UI.RadComboBox radComboBox, bool primeiraLinhaEmBranco = false, List<int> codEmpresas = null)
        {
            // With no companies given, the list falls back to every company the session user may
            // access.
            if (codEmpresas == null || codEmpresas?.Count == 0)
            {
                codEmpresas = new RegrasDeNegocio.Usuario.Permissao(db).Empresas(db.SessionUser.Cod);
            }

            List<int> codCondicoesBloqueadas = new RegrasDeNegocio.Usuario.Permissao(db).CondicoesPagamentoBloqueadas(db.SessionUser.Cod);

            // The left join keeps conditions that have no company link, where `ce.CodEmpresas` is
            // null, as open to all. Linked conditions must match an allowed company, and blocked
            // conditions are dropped. `Distinct` collapses repeats: a condition linked to
            // companies 1 and 2 yields two joined rows but only one item.
            var list = (from c in db.TAB_Condicoes.AsNoTracking()
                        from ce in db.TAB_CondicoesEmpresas.Where(x => c.Cod == x.CodCondicoes).DefaultIfEmpty()
                        where c.Ativo == true && (codEmpresas.Contains(ce.CodEmpresas ?? 0) || ce.CodEmpresas == null)
                        && codCondicoesBloqueadas.Contains(c.Cod) == false
                        select new
                        {
                            c.Cod,
                            c.Descricao
                        }).Distinct().ToList<Object>();

            RadComboBoxHelper.MontaComboBox(radComboBox, list, primeiraLinhaEmBranco, "Cod", "Descricao");
        }

        #endregion Condições de Pagamento

        #region Clientes

        public void MontaComboBoxVeiculos(Telerik.Web.UI.RadComboBox radComboBox, bool branco, bool mostraCheckBox = false)
        {
            // Each item's text joins description and plate as "Descricao - Placa", sorted by
            // description.
            var listaTAB_ProdutosGrupos = db.TAB_ClientesVeiculos.OrderBy(vei => vei.DescricaoVeiculos).Select(vei => new { vei.Cod, Descricao = vei.DescricaoVeiculos + " - " + vei.Placa }).ToList<object>();
            RadComboBoxHelper<TAB_ProdutosGrupos>.MontaComboBox(radComboBox, listaTAB_ProdutosGrupos, x => x.Cod, y => y.Descricao, branco, mostraCheckBox);
        }
        #endregion Clientes

        #region Contas CRM

        public void MontaComboBoxContasCRM(Telerik.Web.UI.RadComboBox comboBox, OrigemContas origemContas)
        {
            // ERP clients use the client combo builder; the account query is not used.
            if (origemContas == OrigemContas.ClientesERP)
                MontaComboBoxClientes(comboBox, false, false, false, false, true);
            else
            {
                // Non-ERP origins load through the web service. `ContasCRM` calls
                // "RetornaContasCRM", and any other origin calls "RetornaContasTodosCRM".
                string nomeMetodoWebService = "RetornaContasTodosCRM";
                if (origemContas == OrigemContas.ContasCRM)
                    nomeMetodoWebService = "RetornaContasCRM";

                RadComboBoxHelper.MontaComboBoxWebService(comboBox, nomeMetodoWebService, "~/ws_retornaDados.asmx", "crm.V_Contas");
                // Client-side filtering is turned off, so the combo shows the items as the service
                // returns them.
                comboBox.Filter = RadComboBoxFilter.None;
            }
        }

        /// <summary>
        /// Puts a single account in the combo and selects it, without loading the full list.
        /// </summary>
        public void MostraComboBoxContasCRM(Telerik.Web.UI.RadComboBox comboBox, OrigemContas origemContas, int codContas)
        {
            if (origemContas == OrigemContas.ClientesERP)
                MostraClienteWebService(comboBox, codContas, true, true);
            else
            {
                comboBox.Items.Clear();
                comboBox.Text = string.Empty;

                // Only an active account is found. Its text is "Cod - Descricao", so code 15 shows
                // as "15 - " followed by its description.
                var list = db.crm_V_Contas.Where(conta => conta.Cod == codContas && conta.Ativo == true)
                    .Select(conta => new { conta.Cod, Descricao = conta.Cod + " - " + conta.Descricao })
                    .FirstOrDefault();

                RadComboBoxItem item = new RadComboBoxItem();

                if (list != null)
                {
                    item.Value = list.Cod.ToString();
                    item.Text = list.Descricao;

                    comboBox.Items.Add(item);
                    comboBox.SelectedValue = list.Cod.ToString();
                }
                else
                   LimparCamposHelper.Limpar(comboBox);
            }
        }

        #endregion Contas CRM

        #region Usuarios CRM

        /// <summary>
        /// Selects the item whose value equals the contact code. If no item matches, the contact is
        /// looked up and appended first. When the lookup also finds nothing, the combo is left as
        /// it was.
        /// </summary>
        public void MostraComboBoxUsuariosResponsavelCRM(Telerik.Web.UI.RadComboBox comboBox, int codUsuarios)
        {
            int itemIndex = 0;
            bool found = false;

            for (int i = 0; i < comboBox.Items.Count; i++)
            {
                // Values are compared as integers through the `Int()` extension, not as strings.
                if (comboBox.Items[i].Value.Int() == codUsuarios)
                {
                    itemIndex = i;
                    found = true;
                    break;
                }
            }

            if (found)
            {
                // Clears any earlier selection before setting the new index.
                comboBox.ClearSelection();
                comboBox.SelectedIndex = itemIndex;
            }
            else
            {
                var list = db.TAB_Contatos.Where(user => user.Cod == codUsuarios)
                            .Select(user => new { user.Cod, Nome = user.Descricao })
                            .FirstOrDefault();

                RadComboBoxItem item = new RadComboBoxItem();

                if (list != null)
                {
                    item.Value = list.Cod.ToString();
                    item.Text = list.Nome;

                    comboBox.Items.Add(item);
                    // The appended item is then selected by its code through the helper.
                    RadComboBoxHelper.MostraComboBox(comboBox, codUsuarios);
                }
            }
        }

        #endregion Usuarios CRM
    }
}
