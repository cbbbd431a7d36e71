/*
 * Builds a PDF report of one CRM project. It loads the project, its requirements, stages, team,
 * resources and news for the project code in the filters into view-model lists. Each list is
 * registered as a named report data source, and the report is either rendered into the update
 * panel or returned as bytes. Stage activities are not bound up front: they stay in the
 * ProjetosEtapas field and are served per stage when the report engine requests the
 * ProjetoEtapaAtividade subreport. The filters and all lists are instance state overwritten by
 * every generation call.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Util.Report;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Web.UI;
using Microsoft.Reporting.WebForms;
using Evvavex.Util;
using System.Web;
using ReportViewer = Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer;
using ReportDataSource = Jalritor.ERP.Dominio.Relatorios.Impressao.ReportDataSource;
using SubreportDefinition = Jalritor.ERP.Dominio.Relatorios.Impressao.SubreportDefinition;

namespace Jalritor.ERP.Dominio.Relatorios.CRM.Projetos
{
    public partial class Projetos
    {
        #region *** Atributos e Construtor

        /// <summary>
        /// Database context, passed in by the caller or created by the constructor; its SessionUser
        /// also decides which company logo the report shows.
        /// </summary>
        private DataBaseEntities db;
        private UpdatePanel upp;
        private FiltrosProjetos filtros;

        List<MV_Projeto> ListaProjetos;
        List<MV_ProjetoEtapa> ListaProjetosEtatas;
        List<MV_ProjetoMembro> ListaProjetosMembros;
        List<MV_ProjetoNoticia> ListaProjetosNoticias;
        List<MV_ProjetoRecurso> ListaProjetosRecursos;
        List<MV_ProjetoRequisito> ListaProjetosRequisitos;
        /// <summary>
        /// Kept after loading because the subreport handler reads its Atividades later, while the
        /// report is being rendered.
        /// </summary>
        MV_ProjetosEtapas ProjetosEtapas;

        public Projetos(UpdatePanel upp, DataBaseEntities db = null)
        {
            // With no context supplied, the instance creates and uses its own.
            this.db = db ?? new DataBaseEntities();
            this.upp = upp;
        }

        #endregion

        #region *** Métodos Publicos

        public void Gerar(FiltrosProjetos filtros)
        {
            GerarRelatorio(filtros).Gerar(upp);
        }

        public byte[] GerarBytes(FiltrosProjetos filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }

        #endregion

        #region *** Métodos Privados
        /// <summary>
        /// The filters are stored before loading because every loader reads this.filtros;
        /// CarregarDados throws before any viewer is built when no project is found.
        /// </summary>
        private ReportViewer GerarRelatorio(FiltrosProjetos filtros)
        {
            this.filtros = filtros;

            CarregarDados();

            // The logo company is the session company code when it is positive, otherwise 1; for
            // example, a code of 0 yields 1.
            ReportViewer reportViewer = new ReportViewer()
            {
                ReportDefinition = Rec_Projetos.Projeto,
                ModoImpressao = ModoImpressao.PDF,
                CodEmpresaLogo = (db.SessionUser.CodEmpresa.Int() > 0
                    ? db.SessionUser.CodEmpresa.Int()
                    : 1)
            };

            // These data source names must match the dataset names declared in the report
            // definition, otherwise the bound lists are not found.
            reportViewer.ReportDataSource.Add(new ReportDataSource("MV_Projeto", this.ListaProjetos));
            reportViewer.ReportDataSource.Add(new ReportDataSource("MV_ProjetoEtapa", this.ListaProjetosEtatas));
            reportViewer.ReportDataSource.Add(new ReportDataSource("MV_ProjetoMembro", this.ListaProjetosMembros));
            reportViewer.ReportDataSource.Add(new ReportDataSource("MV_ProjetoNoticia", this.ListaProjetosNoticias));
            reportViewer.ReportDataSource.Add(new ReportDataSource("MV_ProjetoRecurso", this.ListaProjetosRecursos));
            reportViewer.ReportDataSource.Add(new ReportDataSource("MV_ProjetoRequisito", this.ListaProjetosRequisitos));

            reportViewer.SubreportDefinition.Add(new SubreportDefinition("ProjetoEtapaAtividade", Rec_Projetos.ProjetoEtapaAtividade));
            // Without this handler the ProjetoEtapaAtividade subreport receives no data source.
            reportViewer.SubreportProcessing = LocalReport_SubreportProcessing;

            return reportViewer;
        }

        #endregion

        #region *** Carregar DataSource

        private void CarregarDados()
        {
            CarregarProjeto();
            // A null or empty project list ends the generation with a business rule exception, so
            // none of the remaining queries run.
            if (ListaProjetos == null || ListaProjetos.Count == 0) throw new RegraDeNegocioException("Projeto não encontrado para gerar a impressão.");

            CarregarRequisitos();
            CarregarEtapas();
            CarregarEquipe();
            CarregarRecursos();
            CarregarNoticias();
        }

        private void CarregarRequisitos()
        {
            ListaProjetosRequisitos = db.crm_TAB_ProjetosRequisitos.Where(r => r.CodProjetos == filtros.CodProjetos).Select(r => new MV_ProjetoRequisito() { Cod = r.Cod, Descricao = r.Descricao }).ToList();
        }

        private void CarregarEtapas()
        {
            // Fills ProjetosEtapas through the out parameter; the third argument is true only for
            // analytic analysis.
            new ConsultarProjetosEtapas(db).CarregarEtapasProjeto(this.filtros.CodProjetos, out ProjetosEtapas,
                this.filtros.Analise == TipoAnalise.Analitica, false);

            // Each stage's charged-hours text gets " / " plus its planned minutes formatted as
            // hours, but only when MinutosPrevistos is non-null and non-zero; null or 0 leaves the
            // text unchanged.
            ListaProjetosEtatas = ProjetosEtapas.Etapas.Select(e => new MV_ProjetoEtapa()
            {
                CodEtapa = e.Cod,
                Nivel = e.Nivel,
                Descricao = e.Descricao,
                HorasCobradas = e.HorasCobradas + (e.MinutosPrevistos.GetValueOrDefault() == 0 ? "" : " / " + FormatHelper.MinutosEmHoras(e.MinutosPrevistos.Decimal())),
                HorasUtilizadas = e.HorasUtilizadas,
                DataInicio = e.DataInicio,
                DataPrevisao = e.DataPrevisao
            }).ToList();

            if (this.ListaProjetosEtatas != null && this.ListaProjetosEtatas.Count > 0)
            {
                // Totals are summed in minutes across all activities and formatted only
                // afterwards.
                var horasCobradas = ProjetosEtapas.Atividades.Sum(x => x.HorasCobradasInt);
                var previstoEtapas = ProjetosEtapas.Etapas.Sum(x => x.MinutosPrevistos);

                string quantidadeCobradas = FormatHelper.MinutosEmHoras(horasCobradas);
                // Sum over the nullable planned minutes skips nulls, and the planned part is
                // appended only when that total is positive.
                if (previstoEtapas > 0) quantidadeCobradas += " / " + FormatHelper.MinutosEmHoras(previstoEtapas.Decimal());

                // Only the first stage item carries the totals; the other items leave them unset.
                this.ListaProjetosEtatas.First().HorasCobradasTotal = quantidadeCobradas;

                var qtdUtilizado = ProjetosEtapas.Atividades.Sum(x => x.HorasUtilizadasInt);

                this.ListaProjetosEtatas.First().HorasUtilizadasTotal = FormatHelper.MinutosEmHoras(qtdUtilizado);
            }
        }

        private void CarregarEquipe()
        {
            // Inner join: a member whose responsible code has no matching contact is left out of
            // the team list.
            ListaProjetosMembros = (from m in db.crm_TAB_ProjetosMembros
                                    join c in db.TAB_Contatos on m.CodUsuariosResponsavel equals c.Cod
                                    where m.CodProjetos == filtros.CodProjetos
                                    select new MV_ProjetoMembro
                                    {
                                        UsuarioDescricao = c.Descricao,
                                        Funcao = m.Funcao
                                    }).ToList();
        }

        private void CarregarRecursos()
        {
            ListaProjetosRecursos = db.crm_TAB_ProjetosRecursos.Where(r => r.CodProjetos == filtros.CodProjetos).Select(r => new MV_ProjetoRecurso() { Descricao = r.Descricao }).ToList();
        }

        private void CarregarNoticias()
        {
            // Inner join again: news whose contact code has no matching contact is dropped.
            ListaProjetosNoticias = (from n in db.crm_TAB_ProjetosNoticias
                                     join c in db.TAB_Contatos on n.CodContatos equals c.Cod
                                     where n.CodProjetos == filtros.CodProjetos
                                     select new MV_ProjetoNoticia
                                     {
                                         Data = n.DataCriacao,
                                         Titulo = n.Descricao,
                                         Texto = n.Texto,
                                         UsuarioDescricao = c.Descricao
                                     }).ToList();
        }

        #endregion

        #region *** Impressão Atividades (SUBREPORT)

        /// <summary>
        /// Raised by the report engine for each subreport instance; only the ProjetoEtapaAtividade
        /// path is handled, so any other subreport gets no data.
        /// </summary>
        void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "ProjetoEtapaAtividade")
            {
                // Takes the first value of the CodEtapa parameter as an int and filters the
                // activities already held in ProjetosEtapas, so this works only after
                // CarregarEtapas has run; descriptions are HTML-decoded before binding.
                int codEtapa = ConversorHelper.Int(e.Parameters["CodEtapa"].Values[0]);
                var listaAtividade = ProjetosEtapas.Atividades.Where(a => a.CodProjetosEtapas == codEtapa).Select(a => new
                MV_ProjetoEtapaAtividade
                {
                    CodEtapa = a.CodProjetosEtapas,
                    DataPrevisao = a.DataPrevisao,
                    Titulo = a.Titulo,
                    Descricao = HttpUtility.HtmlDecode(a.Descricao),
                    HorasCobradas = a.HorasCobradas,
                    HorasUtilizadas = a.HorasUtilizadas,
                    UsuarioResponsavel = a.Responsavel
                }).ToList();

                // Uses the fully qualified Microsoft type because the ReportDataSource alias
                // points to the Impressao class; the name must match the subreport's dataset.
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_ProjetoEtapaAtividade", listaAtividade));
            }
        }

        #endregion
    }
}
