/*
 * Fills Telerik RadComboBox controls with pesticide-related choices for the web pages. It does
 * this in three ways, all using the partial class's shared db context. The talhões combo is filled
 * from a database query, limited either to one empreendimento or to the companies that Permissao
 * returns. The web-service combos are only set up with a service path, method name and table key,
 * and each Mostra method loads one saved record so an existing value can be displayed without
 * calling the service. The integration combos get their entities from an Integrar class chosen by
 * TipoIntegracao and bind them on Cod and Descricao.
 */
using Jalritor.Integracoes;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Culturas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Diagnosticos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Localidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Produtos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.UnidadesMedidas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.ERP.Dominio.Repositorio.ModelAgro;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.Report;
using Jalritor.Util.UI;
using System;
using System.Linq;
using System.Web.UI;
using Telerik.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    using Integracoes = Jalritor.Integracoes;
    public partial class RadComboBox
    {
        /// <summary>
        /// Fills the combo with talhões as Cod/Descricao pairs. When codEmpreendimentos is
        /// positive, only talhões linked to that empreendimento are included; for zero or negative
        /// values, the list is instead limited by the user's companies.
        /// </summary>
        public void MontaComboAgroTalhoesEmpreendimentos(Telerik.Web.UI.RadComboBox radComboBox, int codEmpreendimentos, bool mostraCheckBox = true, bool primeiraLinhaEmBranco = false)
        {
            // The anonymous type set here fixes the type of query. Both branches below must
            // project the same members (Cod, CodEmpresas, Descricao) in the same order, so they
            // produce that same type and can be assigned back to query.
            var query = db.agro_TAB_Talhoes.OrderBy(t => t.Descricao)
                .Select(t => new { t.Cod, t.CodEmpresas, t.Descricao });

            if (codEmpreendimentos > 0)
            {
                // This is an inner join on the link table, so talhões without a link row for this
                // empreendimento are dropped. If a talhão has more than one link row to the same
                // empreendimento, it appears once per row.
                query =
                   from q in query
                   join empt in db.agro_TAB_EmpreendimentosTalhoes on q.Cod equals empt.CodTalhoes
                   where empt.CodEmpreendimentos == codEmpreendimentos
                   select new { q.Cod, q.CodEmpresas, q.Descricao };
            }
            else
            {
                // The company codes from QueryEmpresas are used with Contains, so only talhões
                // whose CodEmpresas is in that set remain.
                var codEmpresasUsuario = new Permissao(db).QueryEmpresas();
                query = query.Where(s => codEmpresasUsuario.Contains(s.CodEmpresas)).Select(s => new { s.Cod, s.CodEmpresas, s.Descricao });
            }

            // The rows are materialised as a list of dynamic, so the x.Cod and y.Descricao
            // selectors are resolved at run time against the anonymous type.
            RadComboBoxHelper<ERP.Dominio.Repositorio.ModelERP.TAB_ProdutosGrupos>.MontaComboBox(ComboBox: radComboBox, data: query.ToList<dynamic>(),
                dataValueField: x => x.Cod, dataTextField: y => y.Descricao, primeiraLinhaEmBranco: primeiraLinhaEmBranco, mostraCheckBox: mostraCheckBox);
        }

        #region WebService

        /// <summary>
        /// Packaging units are not read here. The three constants are handed to
        /// MontaComboBoxWebService, and the combo gets its items from the service method named in
        /// metodo.
        /// </summary>
        public void MontaComboBoxUnidadesMedidasEmbalagemAgrotoxicosWebService(Telerik.Web.UI.RadComboBox comboBox)
        {
            // The dosage and area methods below use this same table key and differ from this one
            // only in the service method name.
            const string caminhoArquivo = "~/ws_retornaDados.asmx",
                         metodo = "UnidadesMedidasEmbalagemAgrotoxicos",
                         enumTabela = "agrotoxico.TAB_UnidadesMedidas";


            RadComboBoxHelper.MontaComboBoxWebService(comboBox, metodo, caminhoArquivo, enumTabela);
        }

        public void MontaComboBoxUnidadesMedidasDosagemAgrotoxicosWebService(Telerik.Web.UI.RadComboBox comboBox)
        {
            const string caminhoArquivo = "~/ws_retornaDados.asmx",
                         metodo = "UnidadesMedidasDosagemAgrotoxicos",
                         enumTabela = "agrotoxico.TAB_UnidadesMedidas";

            RadComboBoxHelper.MontaComboBoxWebService(comboBox, metodo, caminhoArquivo, enumTabela);
        }

        /// <summary>
        /// Shows one dosage unit that is already stored. The combo is emptied and then refilled
        /// with just the matching record, selected, instead of the full list from the service.
        /// </summary>
        public void MostraComboBoxUnidadesMedidasDosagemAgrotoxicosWebService(Telerik.Web.UI.RadComboBox comboBox, int codUnidadesMedidasDosagem)
        {
            comboBox.Items.Clear();
            comboBox.Text = String.Empty;

            // FirstOrDefault returns null when no unit has that Cod, and that null sends control
            // to the else branch.
            var query = (from un in db.agrotoxico_TAB_UnidadesMedidas
                         where un.Cod == codUnidadesMedidasDosagem
                         select new { un.Cod, un.Descricao }).FirstOrDefault();

            // The item is created before the check but added only when a row was found. For
            // example, with codUnidadesMedidasDosagem 5 and a matching row, the combo holds one
            // item with value "5" and SelectedValue "5".
            var itemComboBox = new RadComboBoxItem();
            if (query != null)
            {
                itemComboBox.Value = query.Cod.ToString();
                itemComboBox.Text = query.Descricao;
                comboBox.Items.Add(itemComboBox);
                comboBox.SelectedValue = codUnidadesMedidasDosagem.ToString();
            }
            else
                LimparCamposHelper.Limpar(comboBox);
        }

        public void MontaComboBoxUnidadesMedidasAreaTratarAgrotoxicosWebService(Telerik.Web.UI.RadComboBox comboBox)
        {
            const string caminhoArquivo = "~/ws_retornaDados.asmx",
                         metodo = "UnidadesMedidasAreaTratarAgrotoxicos",
                         enumTabela = "agrotoxico.TAB_UnidadesMedidas";


            RadComboBoxHelper.MontaComboBoxWebService(comboBox, metodo, caminhoArquivo, enumTabela);
        }

        /// <summary>
        /// Works the same way as the dosage method above, but for the area-to-treat unit code.
        /// </summary>
        public void MostraComboBoxUnidadesMedidasAreaTratarAgrotoxicosWebService(Telerik.Web.UI.RadComboBox comboBox, int codUnidadesMedidasAreaTratar)
        {
            comboBox.Items.Clear();
            comboBox.Text = String.Empty;

            var query = (from un in db.agrotoxico_TAB_UnidadesMedidas
                         where un.Cod == codUnidadesMedidasAreaTratar
                         select new { un.Cod, un.Descricao }).FirstOrDefault();

            var itemComboBox = new RadComboBoxItem();
            if (query != null)
            {
                itemComboBox.Value = query.Cod.ToString();
                itemComboBox.Text = query.Descricao;
                comboBox.Items.Add(itemComboBox);
                comboBox.SelectedValue = codUnidadesMedidasAreaTratar.ToString();
            }
            else
                LimparCamposHelper.Limpar(comboBox);
        }

        public void MontaComboBoxDiagnosticosAgrotoxicosWebService(Telerik.Web.UI.RadComboBox comboBox)
        {
            const string caminhoArquivo = "~/ws_retornaDados.asmx",
                         metodo = "RetornaDiagnosticosAgrotoxicos",
                         enumTabela = "agrotoxico.TAB_Diagnosticos";


            RadComboBoxHelper.MontaComboBoxWebService(comboBox, metodo, caminhoArquivo, enumTabela);
        }

        /// <summary>
        /// Follows the same clear, look up and select pattern, reading from the diagnostics table
        /// instead of units.
        /// </summary>
        public void MostraComboBoxDiagnosticosAgrotoxicosWebService(Telerik.Web.UI.RadComboBox comboBox, int codDiagnosticos)
        {
            comboBox.Items.Clear();
            comboBox.Text = String.Empty;

            var query = (from d in db.agrotoxico_TAB_Diagnosticos
                         where d.Cod == codDiagnosticos
                         select new { d.Cod, d.Descricao }).FirstOrDefault();

            var itemComboBox = new RadComboBoxItem();
            // Without a matching diagnosis, the combo is passed to LimparCamposHelper.Limpar
            // instead of being left with an empty item.
            if (query != null)
            {
                itemComboBox.Value = query.Cod.ToString();
                itemComboBox.Text = query.Descricao;
                comboBox.Items.Add(itemComboBox);
                comboBox.SelectedValue = codDiagnosticos.ToString();
            }
            else
                LimparCamposHelper.Limpar(comboBox);
        }

        #endregion

        #region Integracoes Receituario Agronomico

        /// <summary>
        /// Each method in this region builds an Integrar class with db and the given
        /// TipoIntegracao, gets its entity list, and binds it using the property names "Cod" and
        /// "Descricao".
        /// </summary>
        public void MontaComboBoxCulturasIntegracoesAgrotoxicos(Telerik.Web.UI.RadComboBox comboBox, TipoIntegracao tipoIntegracao)
        {
            var culturas = new IntegrarCulturas(db, tipoIntegracao).RetornaCulturas();
            RadComboBoxHelper.MontaComboBox<Integracoes.Agrotoxicos.Entidades.Cultura>(comboBox, culturas, true, "Cod", "Descricao");
        }

        /// <summary>
        /// numeroRegistroMAPA is passed to RetornaProdutos unchanged, including the empty-string
        /// default.
        /// </summary>
        public void MontaComboBoxProdutosIntegracoesAgrotoxicos(Telerik.Web.UI.RadComboBox comboBox, TipoIntegracao tipoIntegracao, string numeroRegistroMAPA = "")
        {
            var produtos = new IntegrarProdutos(db, tipoIntegracao).RetornaProdutos(numeroRegistroMAPA);
            RadComboBoxHelper.MontaComboBox<Integracoes.Agrotoxicos.Entidades.Produto>(comboBox, produtos, true, "Cod", "Descricao");
        }

        public void MontaComboBoxVolumesEmbalagensIntegracoesAgrotoxicos(Telerik.Web.UI.RadComboBox comboBox, TipoIntegracao tipoIntegracao)
        {
            // Packaging volumes come from the units-of-measure integration, so they are bound as
            // the UnidadeMedida entity.
            var volumes = new IntegrarUnidadesMedidas(db, tipoIntegracao).RetornaVolumesEmbalagens();
            RadComboBoxHelper.MontaComboBox<Integracoes.Agrotoxicos.Entidades.UnidadeMedida>(comboBox, volumes, true, "Cod", "Descricao");
        }

        /// <summary>
        /// There are two overloads for localities: this one looks them up by city code and the next
        /// one by CPFCNPJ. Both bind the same Localidade entity.
        /// </summary>
        public void MontaComboBoxLocalidadesIntegracoesAgrotoxicos(Telerik.Web.UI.RadComboBox comboBox, TipoIntegracao tipoIntegracao, int codCidades)
        {
            var localidades = new IntegrarLocalidades(db, tipoIntegracao).RetornaLocalidades(codCidades);
            RadComboBoxHelper.MontaComboBox<Integracoes.Agrotoxicos.Entidades.Localidade>(comboBox, localidades, true, "Cod", "Descricao");
        }

        public void MontaComboBoxLocalidadesIntegracoesAgrotoxicos(Telerik.Web.UI.RadComboBox comboBox, TipoIntegracao tipoIntegracao, string CPFCNPJ)
        {
            var localidades = new IntegrarLocalidades(db, tipoIntegracao).RetornaLocalidades(CPFCNPJ);
            RadComboBoxHelper.MontaComboBox<Integracoes.Agrotoxicos.Entidades.Localidade>(comboBox, localidades, true, "Cod", "Descricao");
        }

        public void MontaComboBoxDiagnosticosIntegracoesAgrotoxicos(Telerik.Web.UI.RadComboBox comboBox, TipoIntegracao tipoIntegracao)
        {
            var diagnosticos = new IntegrarDiagnosticos(db, tipoIntegracao).RetornaDiagnosticos();
            RadComboBoxHelper.MontaComboBox<Integracoes.Agrotoxicos.Entidades.Diagnostico>(comboBox, diagnosticos, true, "Cod", "Descricao");
        }

        /// <summary>
        /// tipoUnidadesMedidas is passed through to RetornaUnidadesMedidas, which decides which
        /// kind of units the list holds.
        /// </summary>
        public void MontaComboBoxUnidadesMedidasIntegracoesAgrotoxicos(Telerik.Web.UI.RadComboBox comboBox, TipoIntegracao tipoIntegracao, TipoUnidadesMedidas tipoUnidadesMedidas)
        {
            var unidadesMedidas = new IntegrarUnidadesMedidas(db, tipoIntegracao).RetornaUnidadesMedidas(tipoUnidadesMedidas);
            RadComboBoxHelper.MontaComboBox<Integracoes.Agrotoxicos.Entidades.UnidadeMedida>(comboBox, unidadesMedidas, true, "Cod", "Descricao");
        }

        #endregion
    }
}
