/*
 * Fills Telerik RadComboBox controls with options for agrochemical integration data, equipment,
 * tax declaration enums, fleet routes and Auryn JSON fields. Some methods query the shared db
 * context and bind the rows through RadComboBoxHelper. Enum-based methods let the generic helper
 * build items from an enum type. The web-service methods point the combo at ws_retornaDados.asmx
 * so options load from there, and the matching Mostra methods add only the single item for a known
 * code. Any method that reads db needs that field set first, or it throws a
 * NullReferenceException.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.Util.AppPortal.Agrotoxico.Entidades;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.DIME.EnumeradosDIME;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Enumerados;



namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
   public partial class RadComboBox
   {
      /// <summary>
      /// Data context shared by the query-based methods; the enum and web-service methods do not
      /// use it.
      /// </summary>
      Repositorio.DataBaseEntities db;

      /// <summary>
      /// The integration object receives db and the integration type and returns the application
      /// types from the portal; each item uses Cod as its value and Descricao as its text.
      /// </summary>
      public void MontaComboBoxTiposAplicacoesIntegracoesAgrotoxicos(Telerik.Web.UI.RadComboBox comboBox, Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados.TipoIntegracao tipoIntegracao)
      {
         //Aplica os filtros do componente de integração de lista de aplicações de agrotóxicos.
         var integracaoAgrotoxicos = new Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.TiposAplicacoes.IntegrarTiposAplicacoes(db,
                                                                                                                                              tipoIntegracao);
         List<Jalritor.Integracoes.Agrotoxicos.Entidades.TipoAplicacao> listaDadosPortal = integracaoAgrotoxicos.RetornaTiposAplicaoes();

         //Aplica os dados recebidos no commbobox.
         Jalritor.Util.UI.RadComboBoxHelper.MontaComboBox(comboBox, listaDadosPortal, true, "Cod", "Descricao", false);
      }

      /// <summary>
      /// Lists equipment, optionally only those linked to one agrochemical application type.
      /// </summary>
      public void MontaComboBoxEquipamentos(Telerik.Web.UI.RadComboBox drlCodEquipamentos, bool branco, int codTiposAplicacaoAgrotoxicos = 0, bool mostrarTodosEquipamentos = false)
      {
         // Left join through DefaultIfEmpty: equipment with no link still appears, with type -1.
         // Equipment linked to several types yields one row per link, so equipment 5 linked to
         // types 2 and 3 gives two rows when every equipment is shown.
         var relacaoEquipamentoTipoAplicacao = from equipamento in db.agrotoxico_TAB_Equipamentos
                                               from relacao in db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos.Where(x => x.CodEquipamentos == equipamento.Cod).DefaultIfEmpty()
                                               select new { Cod = equipamento.Cod, Descricao = equipamento.Descricao, CodTiposAplicacaoAgrotoxicos = (relacao == null ? -1 : relacao.CodTiposAplicacaoAgrotoxicos) };

         // With the default codTipoAplicacaoAgrotoxicos of 0, only equipment linked to type 0
         // stays, and unlinked equipment (-1) is dropped unless -1 is passed.
         if (!mostrarTodosEquipamentos)
            relacaoEquipamentoTipoAplicacao = relacaoEquipamentoTipoAplicacao.Where(x => x.CodTiposAplicacaoAgrotoxicos == codTiposAplicacaoAgrotoxicos);

         // ToList<object> runs the query before the rows are handed to the helper.
         Jalritor.Util.UI.RadComboBoxHelper<agrotoxico_TAB_Equipamentos>.MontaComboBox(drlCodEquipamentos,
                                                                                     relacaoEquipamentoTipoAplicacao.ToList<object>(),
                                                                                     x => x.Cod, y => y.Descricao, branco);
      }

      /// <summary>
      /// No items are added here; the combo asks the CulturasIntegracaoPortal method of the web
      /// service for its options.
      /// </summary>
      public void MontaComboBoxCulturas_IntegracaoPortal(Telerik.Web.UI.RadComboBox comboBox)
      {
         Jalritor.Util.UI.RadComboBoxHelper.MontaComboBoxWebService(comboBox,
                                                                  "CulturasIntegracaoPortal",
                                                                  "~/ws_retornaDados.asmx",
                                                                  "");
      }

      /// <summary>
      /// Puts only the crop with the given code into the combo and selects it, so a saved code
      /// shows without loading the full list.
      /// </summary>
      public void MostraComboBoxCulturas_IntegracaoPortal(Telerik.Web.UI.RadComboBox comboBox, int codCultura)
      {
         // Clearing items and text first means a failed lookup never leaves an earlier selection
         // on screen.
         comboBox.Items.Clear();
         comboBox.Text = string.Empty;

         Cultura cultura = null;

         try
         {
            // A code of zero or less skips the lookup, so cultura stays null and the combo is
            // cleared.
            if (codCultura > 0)
               cultura = new Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicosPortal.Culturas().Buscar(codCultura);
         }
         catch (RegraDeNegocioException) { }

         Telerik.Web.UI.RadComboBoxItem item = new Telerik.Web.UI.RadComboBoxItem();

         if (cultura != null)
         {
            item.Value = cultura.Cod.ToString();
            item.Text = cultura.Descricao;

            comboBox.Items.Add(item);
            // Selects by the requested code, which is also the lookup key for the item just added.
            comboBox.SelectedValue = codCultura.ToString();
         }
         else{ Jalritor.Util.UI.LimparCamposHelper.Limpar(comboBox); }
      }

      public void MontaComboBoxTiposAplicacoesAgrotoxicos_IntegracaoPortal(Telerik.Web.UI.RadComboBox comboBox)
      {
         Jalritor.Util.UI.RadComboBoxHelper.MontaComboBoxWebService(comboBox,
                                                                  "TiposAplicacoesAgrotoxicosIntegracaoPortal",
                                                                  "~/ws_retornaDados.asmx",
                                                                  "");
      }

      /// <summary>
      /// Same flow as the crop version, for application types: a positive code is looked up, a
      /// business-rule exception counts as not found, and a miss clears the combo.
      /// </summary>
      public void MostraComboBoxTiposAplicacoesAgrotoxicos_IntegracaoPortal(Telerik.Web.UI.RadComboBox comboBox, int codTipoAplicacao)
      {
         comboBox.Items.Clear();
         comboBox.Text = string.Empty;

         TipoAplicacao tipoAplicacao = null;

         try
         {
            if (codTipoAplicacao > 0)
               tipoAplicacao = new Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicosPortal.TiposAplicacoes().Buscar(codTipoAplicacao);
         }
         catch (RegraDeNegocioException) { }

         Telerik.Web.UI.RadComboBoxItem item = new Telerik.Web.UI.RadComboBoxItem();

         if (tipoAplicacao != null)
         {
            item.Value = tipoAplicacao.Cod.ToString();
            item.Text = tipoAplicacao.Descricao;

            comboBox.Items.Add(item);
            comboBox.SelectedValue = codTipoAplicacao.ToString();
         }
         else { Jalritor.Util.UI.LimparCamposHelper.Limpar(comboBox); }
      }

      /// <summary>
      /// Options come from the ClassificacaoContribuinteIPI enum.
      /// </summary>
      public void MontaComboBoxClassificacaoContribuinteIPI(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<ClassificacaoContribuinteIPI>(ComboBox, branco);

         // When a blank option is requested, the item at index 0 is taken to be that blank, and
         // its value becomes "-1" so it cannot match a real code.
         if (branco)
            ComboBox.Items[0].Value = "-1";
      }

      /// <summary>
      /// Each of these three methods fills the combo from an enum of the rural producer digital
      /// cash book; branco asks the helper for a blank option.
      /// </summary>
      public void MontaComboBoxTipoExploracao(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<Fiscal.LivroCaixaDigitalProdutorRural.Enumerados.TipoExploracao>(ComboBox, branco);
      }
      public void MontaComboBoxTipoContratante(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<Fiscal.LivroCaixaDigitalProdutorRural.Enumerados.TipoContratante>(ComboBox, branco);
      }
      public void MontaComboBoxTipoDocumento(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<TipoDocumento>(ComboBox, branco);
      }

      /// <summary>
      /// The DIME methods from here through DetalhamentoDespesa each bind one enum from
      /// EnumeradosDIME, brought in by the static using, and add no steps of their own.
      /// </summary>
      public void MontaComboBoxTipoDeclaracaoDIME(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<TipoDeclaracao>(ComboBox, branco);
      }

      public void MontaComboBoxRegimeApuracaoDIME(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<RegimeApuracao>(ComboBox, branco);
      }

      public void MontaComboBoxApuracaoConsolidadaDIME(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<ApuracaoConsolidada>(ComboBox, branco);
      }

      public void MontaComboBoxTransferenciaCreditosDIME(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<TransferenciaCreditos>(ComboBox, branco);
      }

      public void MontaComboBoxSubstitutoTributarioDIME(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<SubstitutoTributario>(ComboBox, branco);
      }

      public void MontaComboBoxEscritaContabilDIME(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<EscritaContabil>(ComboBox, branco);
      }

      public void MontaComboBoxInventarioDIME(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<InventarioReceitaBruta>(ComboBox, branco);
      }

      public void MontaComboBoxAtivoDIME(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<Ativo>(ComboBox, branco);
      }

      public void MontaComboBoxPassivoDIME(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<Passivo>(ComboBox, branco);
      }

      public void MontaComboBoxDemonstracaoResultadoDIME(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<DemonstracaoResultado>(ComboBox, branco);
      }

      public void MontaComboBoxDetalhamentoDespesaDIME(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
      {
         RadComboBoxHelper.MontaComboBox<DetalhamentoDespesa>(ComboBox, branco);
      }

      public void MontaComboBoxFrotaRotas(Telerik.Web.UI.RadComboBox radComboBox, bool branco, bool mostraCheckBox = false)
      {
         string consulta;

         // Only routes with Ativo = 1 are listed.
         consulta = " Select Cod, Descricao From [frota].TAB_Rotas Where Ativo = 1 ";

         // This helper overload takes branco and mostraCheckBox before the column names, unlike
         // the overload used for application types.
         Jalritor.Util.UI.RadComboBoxHelper.MontaComboBox(radComboBox, db.GerarTabela(consulta, "tab"), branco, mostraCheckBox, "Cod", "Descricao");
      }

      /// <summary>
      /// Row shape for a customer entry: code, name, tax ID, supplier flag, salesperson and city
      /// codes, and city name.
      /// </summary>
      private class MV_ClienteComboBox
      {
         public int Cod { get; set; }
         public string Descricao { get; set; }
         public string CPFCNPJ { get; set; }
         public bool Fornecedor { get; set; }
         public int CodVendedores { get; set; }
         public int CodCidades { get; set; }
         public string Cidade { get; set; }
      }

      /// <summary>
      /// Row shape for a city entry with its state.
      /// </summary>
      private class MV_CidadeComboBox
      {
         public int Cod { get; set; }
         public string Descricao { get; set; }
         public string Estado { get; set; }
      }

      /// <summary>
      /// Row shape for a tree node, with CodPai holding the parent code.
      /// </summary>
      private class MV_TreeView
      {
         public int CodPai { get; set; }
         public int Cod { get; set; }
         public string Descricao { get; set; }
      }

      public void MontaComboBoxCamposJSONAuryn(Telerik.Web.UI.RadComboBox ComboBox, bool CheckBox = false, bool branco = false)
      {
         // Sorting by group, field and child keeps the entries of each group together.
         var aurynCampos = from aur in db.TAB_AurynCamposJSON
                           orderby aur.DescricaoGrupo, aur.DescricaoCampo, aur.DescricaoCampoFilho
                           select new
                           {
                              // The text is built child first and group last; empty parts are
                              // skipped except the group. For example, child "Rua", field
                              // "Endereco" and group "Cliente" give "Rua | Endereco | Cliente",
                              // and with an empty field the result is "Rua | Cliente".
                              Cod = aur.Cod,
                              DescricaoCampo = (aur.DescricaoCampoFilho == "" ? "" : aur.DescricaoCampoFilho) 
                              + (aur.DescricaoCampo == "" ? "" : " | " + aur.DescricaoCampo)
                              + " | " + aur.DescricaoGrupo
                           };

         // The helper takes branco before CheckBox, the reverse of this method's parameter order.
         RadComboBoxHelper<TAB_AurynCamposJSON>.MontaComboBox(ComboBox, aurynCampos.ToList<object>(), x => x.Cod, y => y.DescricaoCampo,  branco, CheckBox);

      }

      /// <summary>
      /// Public carrier for up to five text slots, a selection value and a quantity.
      /// </summary>
      public class EstruturaItemIcone
      {
         public string Item1 { get; set; }
         public string Item2 { get; set; }
         public string Item3 { get; set; }
         public string Item4 { get; set; }
         public string Item5 { get; set; }
         public string ValorSelecao { get; set; }
         public int Quantidade { get; set; }
      }

      /// <summary>
      /// Holds a lot and grade for a product and company, with row and column order positions.
      /// </summary>
      private class GradeTipo
      {
         public string Lote { get; set; }
         public string Grade { get; set; }
         public int CodProdutos { get; set; }
         public int CodEmpresas { get; set; }
         public int OrdemLinha { get; set; }
         public int OrdemColuna { get; set; }
      }

      /// <summary>
      /// Pairs a lot code with its description.
      /// </summary>
      private class ProdutosLotes
      {
         public string DescricaoLote { get; set; }
         public string Lote { get; set; }
      }
   }
}
