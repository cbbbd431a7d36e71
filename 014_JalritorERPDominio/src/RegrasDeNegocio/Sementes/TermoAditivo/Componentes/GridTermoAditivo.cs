/*
 * Builds and maintains a grid of seed lots for an additive term, keeping the working list of lots
 * in session through the GridViewSession base. MontaGrid takes lots from the session when the
 * filter matches any. Otherwise it queries ConsultarTermoAditivo. It then binds the grid and sets
 * up each row's columns, treatment combo, enabled state and Enter-key tab chain.
 * AtualizaDadosSessao copies what the user typed in the bound rows back onto the matching session
 * objects. FiltraLotesSessao then returns the lots marked as selected. PesquisaLotesGravados
 * replaces the session list with the lots stored for a term, so a later MontaGrid finds them in
 * session.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.TermoAditivoLotes;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Controls;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.Componentes
{
    using Page = System.Web.UI.Page;
    /// <summary>
    /// Session-backed lot grid; the base constructor receives the page and the session user's Cod.
    /// </summary>
    public class GridTermoAditivo : GridViewSession<MV_Lotes>
    {
        /// <summary>
        /// Not readonly because AdicionaTabulacaoComponentes passes it by ref to
        /// DefineVisibilidadeColuna, which a readonly field would not allow outside the
        /// constructor.
        /// </summary>
        private Jalritor.Util.UI.Controls.GridView _gvwTermoAditivo;
        private readonly DataBaseEntities _db;

        /// <summary>
        /// When db is null, the base argument and the _db assignment each create their own
        /// DataBaseEntities; the first is read here only for SessionUser.Cod.
        /// </summary>
        public GridTermoAditivo(Jalritor.Util.UI.Controls.GridView gvwTermoAditivo, ref Page page, DataBaseEntities db = null) : base(ref page, (db ?? new DataBaseEntities()).SessionUser.Cod)
        {
            _db = db ?? new DataBaseEntities();
            _gvwTermoAditivo = gvwTermoAditivo;
        }

        /// <summary>
        /// Returns the list that was bound, whether it came from the session or from the database
        /// query.
        /// </summary>
        public List<MV_Lotes> MontaGrid(int pagina = 0, bool editandoTermo = false, bool atualizaDadosSessao = false, TipoAditivo tipoAditivo = TipoAditivo.Reembalagem, MV_LotesFiltros filtrosLotes = null)
        {
            List<MV_Lotes> dados = null;

            // A new term requires both a producer/repackager and a product in the filters; when
            // editing an existing term these checks are skipped.
            if (!editandoTermo)
            {
                if (filtrosLotes.CodEmpresas == 0)
                {
                    throw new RegraDeNegocioException($@"É necessario filtrar um Produtor/Reembalador.{'\u00A0'}Selecione um Produtor/Reembalador para continuar.");
                }
                if (filtrosLotes.CodProdutos == 0)
                {
                    throw new RegraDeNegocioException($@"É necessario filtrar um Produto.{'\u00A0'}Selecione um Produto para continuar.");
                }
            }

            // Without filters the whole session list is taken; with filters only the session lots
            // matching MontaPredicate are taken.
            List<MV_Lotes> dadosSessao = filtrosLotes == null ? PegaDadosSessao() : PegaDadosSessao(filtrosLotes.MontaPredicate());
            // A non-empty session match wins and the database is not queried; for example, 10 lots
            // in session with 3 matching the filter binds just those 3.
            if ((dadosSessao?.Count ?? 0) > 0)
            {
                dados = dadosSessao;
            }
            else
            {
                // Reached only when the session gave no match, so the lots are loaded from
                // ConsultarTermoAditivo using the filters.
                dados = dados ?? new ConsultarTermoAditivo(_db).CarregarDados(filtrosLotes);
                if (dados.Count == 0)
                {
                    // An empty query result raises a business error before the grid is rebound or
                    // the session is touched.
                    throw new RegraDeNegocioException("Não foi encontrado nenhum Lote com os filtros informados.");
                }
                // The session is overwritten only on request; otherwise the next call with the
                // same filters queries the database again.
                if (atualizaDadosSessao)
                {
                    GravaDadosSessao(dados);
                }
            }

            Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes.GridViewHelper.MontaGridView(_gvwTermoAditivo, dados, pagina, 0);
            // Must follow the binding, because it walks the rows that MontaGridView just created.
            AdicionaTabulacaoComponentes(editandoTermo, tipoAditivo);
            return dados;
        }

        /// <summary>
        /// Hides fixed columns, shows the treatment columns by term type, and sets up each bound
        /// row's combo, enabled state and tab order.
        /// </summary>
        private void AdicionaTabulacaoComponentes(bool editandoTermo, TipoAditivo tipoAditivo)
        {
            //ocultando colunas
            Jalritor.Util.UI.GridViewHelper.DefineVisibilidadeColuna(ref _gvwTermoAditivo, 1, VisibilidadeGridView.Invisivel);
            Jalritor.Util.UI.GridViewHelper.DefineVisibilidadeColuna(ref _gvwTermoAditivo, 3, VisibilidadeGridView.Invisivel);
            Jalritor.Util.UI.GridViewHelper.DefineVisibilidadeColuna(ref _gvwTermoAditivo, 4, VisibilidadeGridView.Invisivel);
            Jalritor.Util.UI.GridViewHelper.DefineVisibilidadeColuna(ref _gvwTermoAditivo, 5, VisibilidadeGridView.Invisivel);
            Jalritor.Util.UI.GridViewHelper.DefineVisibilidadeColuna(ref _gvwTermoAditivo, 6, VisibilidadeGridView.Invisivel);
            Jalritor.Util.UI.GridViewHelper.DefineVisibilidadeColuna(ref _gvwTermoAditivo, 7, VisibilidadeGridView.Invisivel);
            // Columns 7 and 8, hidden here, are made visible again just below for every term type
            // except Reembalagem.
            Jalritor.Util.UI.GridViewHelper.DefineVisibilidadeColuna(ref _gvwTermoAditivo, 8, VisibilidadeGridView.Invisivel);
            //defindo visibilidade das colunas
            _gvwTermoAditivo.Columns[7].Visible = tipoAditivo != TipoAditivo.Reembalagem;
            _gvwTermoAditivo.Columns[8].Visible = tipoAditivo != TipoAditivo.Reembalagem;

            //tabulações e outras definições nos componentes
            RadComboBox radComboBox = new RadComboBox(_db);
            // One RadComboBox helper, sharing _db, fills the treatment combo of every row.
            for (int i = 0; i < _gvwTermoAditivo.Rows.Count; i++)
            {
                GridViewRow row = _gvwTermoAditivo.Rows[i];
                CheckBox chkSelecionar = (CheckBox)row.FindControl("chkSelecionar");
                TextBox txtNumeroEmbalagensOriginal = (TextBox)row.FindControl("txtNumeroEmbalagensOriginal");
                TextBox txtPesoEmbalagemOriginal = (TextBox)row.FindControl("txtPesoEmbalagemOriginal");
                TextBox txtNumeroEmbalagensNovo = (TextBox)row.FindControl("txtNumeroEmbalagensNovo");
                TextBox txtPesoEmbalagemNovo = (TextBox)row.FindControl("txtPesoEmbalagemNovo");
                TextBox txtDataTratamento = (TextBox)row.FindControl("txtDataTratamento");
                Literal ltrCodSementesTratamentos = (Literal)row.FindControl("ltrCodSementesTratamentos");
                Literal ltrObservacaoTratamento = (Literal)row.FindControl("ltrObservacaoTratamento");
                Telerik.Web.UI.RadComboBox drlCodSementesTratamentos = (Telerik.Web.UI.RadComboBox)row.FindControl("drlCodSementesTratamentos");
                int? codSementesTratamentos = ConversorHelper.Int(ltrCodSementesTratamentos.Text);

                // Each row's combo is filled, and the stored treatment is preselected only when
                // the hidden literal holds a positive code.
                radComboBox.MontaComboBoxSementesTratamento(drlCodSementesTratamentos, true);
                if (codSementesTratamentos > 0)
                {
                    radComboBox.MostraComboBox(drlCodSementesTratamentos, codSementesTratamentos.ToString(), false);
                }
                // When an existing term is being edited, every input in the row is disabled, so
                // values can be viewed but not changed.
                if (editandoTermo)
                {
                    chkSelecionar.Enabled = false;
                    txtNumeroEmbalagensOriginal.Enabled = false;
                    txtPesoEmbalagemOriginal.Enabled = false;
                    txtNumeroEmbalagensNovo.Enabled = false;
                    txtPesoEmbalagemNovo.Enabled = false;
                    txtDataTratamento.Enabled = false;
                    drlCodSementesTratamentos.Enabled = false;
                }
                //aplicando tabulações
                txtNumeroEmbalagensOriginal.JSTabEnter(txtPesoEmbalagemOriginal.ClientID);
                // Enter moves focus through the row's fields in order; the weight fields are
                // declared as decimal-only.
                txtPesoEmbalagemOriginal.JSTabEnter(txtNumeroEmbalagensNovo.ClientID, TipoDeCampo.ApenasDecimais);
                txtNumeroEmbalagensNovo.JSTabEnter(txtPesoEmbalagemNovo.ClientID);
                // The last field receives two client IDs, the treatment date and the row's first
                // field.
                txtPesoEmbalagemNovo.JSTabEnter(new string[] { txtDataTratamento.ClientID, txtNumeroEmbalagensOriginal.ClientID }, TipoDeCampo.ApenasDecimais);
            }
        }

        /// <summary>
        /// Rows are matched to session lots by the hidden ltrCodGrid code, and rows without a match
        /// are skipped. Matched objects are changed in place and the whole list is written back;
        /// with no session list nothing happens.
        /// </summary>
        public void AtualizaDadosSessao(TipoAditivo tipoAditivo)
        {
            List<MV_Lotes> dadosSessao = PegaDadosSessao();
            if (dadosSessao == null)
                return;

            bool LoteSelecionado;
            int? NumeroEmbalagensOriginal;
            decimal? PesoEmbalagemOriginal;
            int? NumeroEmbalagensNovo;
            decimal? PesoEmbalagemNovo;
            DateTime? DataTratamento;
            int CodSementesTratamentos;
            string ObservacaoTratamento;
            int cod;
            MV_Lotes dadosCurrent;
            foreach (GridViewRow row in _gvwTermoAditivo.Rows)
            {
                cod = ConversorHelper.Int(((Literal)row.FindControl("ltrCodGrid")).Text);
                dadosCurrent = dadosSessao.FirstOrDefault(dado => dado.Cod == cod);
                if (dadosCurrent != null)
                {
                    LoteSelecionado = ((CheckBox)row.FindControl("chkSelecionar")).Checked;
                    NumeroEmbalagensOriginal = ConversorHelper.Int(((TextBox)row.FindControl("txtNumeroEmbalagensOriginal")).Text);
                    PesoEmbalagemOriginal = ConversorHelper.Decimal(((TextBox)row.FindControl("txtPesoEmbalagemOriginal")).Text);
                    NumeroEmbalagensNovo = ConversorHelper.Int(((TextBox)row.FindControl("txtNumeroEmbalagensNovo")).Text);
                    PesoEmbalagemNovo = ConversorHelper.Decimal(((TextBox)row.FindControl("txtPesoEmbalagemNovo")).Text);
                    DataTratamento = ConversorHelper.Date(((TextBox)row.FindControl("txtDataTratamento")).Text);
                    CodSementesTratamentos = ConversorHelper.Int(((Telerik.Web.UI.RadComboBox)row.FindControl("drlCodSementesTratamentos")).SelectedValue);
                    ObservacaoTratamento = ((Literal)row.FindControl("ltrObservacaoTratamento")).Text;

                    dadosCurrent.Cod = cod;
                    dadosCurrent.LoteSelecionado = LoteSelecionado;
                    // A count or weight equal to 0 is stored as null.
                    dadosCurrent.NumeroEmbalagensOriginal = (NumeroEmbalagensOriginal == 0) ? null : NumeroEmbalagensOriginal;
                    dadosCurrent.PesoEmbalagemOriginal = (PesoEmbalagemOriginal == 0) ? null : PesoEmbalagemOriginal;
                    dadosCurrent.NumeroEmbalagensNovo = (NumeroEmbalagensNovo == 0) ? null : NumeroEmbalagensNovo;
                    dadosCurrent.PesoEmbalagemNovo = (PesoEmbalagemNovo == 0) ? null : PesoEmbalagemNovo;
                    // Treatment fields are copied only for types other than Reembalagem; for
                    // Reembalagem the session keeps whatever treatment values it already had.
                    if (tipoAditivo != TipoAditivo.Reembalagem)
                    {
                        // A date equal to default(DateTime) is stored as null.
                        dadosCurrent.DataTratamento = (DataTratamento == new DateTime()) ? null : DataTratamento;
                        dadosCurrent.CodSementesTratamentos = CodSementesTratamentos;
                        dadosCurrent.ObservacaoTratamento = ObservacaoTratamento;

                    }
                }
            }
            // Writes back the full list, including lots not on the grid's current page, which keep
            // their earlier values.
            GravaDadosSessao(dadosSessao);
        }

        /// <summary>
        /// Replaces the session list with the lots stored under codTermoAditivo; the grid itself is
        /// not rebound here.
        /// </summary>
        public void PesquisaLotesGravados(int codTermoAditivo)
        {
            List<MV_Lotes> dados = (new PesquisarTermoAditivoLotes(_db)).Pesquisar(codTermoAditivo);
            GravaDadosSessao(dados);
        }

        public List<MV_Lotes> FiltraLotesSessao()
        {
            // Takes only the session lots whose LoteSelecionado was set, typically by
            // AtualizaDadosSessao.
            List<MV_Lotes> dados = PegaDadosSessao(x => x.LoteSelecionado);
            // Returns a new list holding the same lot objects, or null when the session query
            // returns null.
            return dados?.Select(x => x).ToList();
        }


    }
}
