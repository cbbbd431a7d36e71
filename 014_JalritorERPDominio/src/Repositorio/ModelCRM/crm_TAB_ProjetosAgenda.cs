/*
 * Holds one agenda entry of a project, with a start time, an optional end time, a description and
 * the responsible contact, and checks it before it is saved. Validar stores the validation type
 * and the context in inherited fields, calls the base class's parameterless Validar, and then
 * writes an audit entry. That entry's text begins with "Excluiu" when auditoriaAcao is
 * Auditoria.Acao.Excluiu and with "Gravou" otherwise. Include and update share one path:
 * AjustarCampos, then ValidarCampos, then ValidarRegistroDuplicado, with each problem added to
 * _inconformidades. The duplicate query reads _db, which is set only by this Validar overload.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    public class crm_TAB_ProjetosAgenda : EntidadeRN, IEntidade
    {
        /// <summary>
        /// Sets _tipoDeValidacao and _db before calling the parameterless Validar, so that any rule
        /// reached from there can query this context. The audit entry is then recorded under
        /// "Agenda Contrato" with Cod as its key.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            Auditoria auditoria = new Auditoria(_db);
            // Reads crm_TAB_Projetos.Descricao when the project navigation is loaded or attached;
            // without it the project's name is left empty.
            string complemento = string.Format("{0} Agenda [Data Hora Início: {1}{2}] do Projeto [{3} - {4}]"
                                               , auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"
                                               , Evvavex.Util.FormatHelper.DataHora(this.DataHoraInicio)
                                               , this.DataHoraFim == DateTime.MinValue ? string.Empty : " - Data Hora Fim: " + Evvavex.Util.FormatHelper.DataHora(this.DataHoraFim)
                                               , this.CodProjetos.ToString()
                                               , this.crm_TAB_Projetos == null ? string.Empty : this.crm_TAB_Projetos.Descricao);
            auditoria.Gravar(auditoriaAcao, complemento, "Agenda Contrato", this.Cod.ToString());
        }

        /// <summary>
        /// Include and update run the same three steps in the same order, so a rule changed in one
        /// private method applies to both.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        /// <summary>
        /// Cancel and delete add no rules, so this class never blocks removing an agenda entry.
        /// </summary>
        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {

        }

        private void AjustarCampos()
        {

        }

        /// <summary>
        /// Each check adds its own RegraInvalida, so one call can report several problems together.
        /// A project or a responsible counts as given when its key is non-zero or its navigation is
        /// set, which lets a new, unsaved related object pass.
        /// </summary>
        private void ValidarCampos()
        {
            if (this.CodProjetos == 0 && this.crm_TAB_Projetos == null)
                _inconformidades.Add(new RegraInvalida("Projeto não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosAgenda>(x => x.CodProjetos), 8));
            if(this.CodUsuariosResponsavel == 0 && this.TAB_Contatos == null)
                _inconformidades.Add(new RegraInvalida("Responsável não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosAgenda>(x => x.CodUsuariosResponsavel), 8));
            // A value of only spaces, such as "   ", counts as missing here. The limit is 100
            // characters, so 101 characters fail.
            if (string.IsNullOrWhiteSpace(this.Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosAgenda>(x => x.Descricao), 8));
            else if (this.Descricao.Length > 100)
                _inconformidades.Add(new RegraInvalida("Descrição deve ter no máximo 100 caracteres.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosAgenda>(x => x.Descricao), 8));
            if (this.DataHoraInicio == DateTime.MinValue)
                _inconformidades.Add(new RegraInvalida("Data Início não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosAgenda>(x => x.DataHoraInicio), 8));
            // A null end time is allowed. Otherwise the end must be strictly later, so a start of
            // 10:00 with an end of 10:00 is rejected.
            if (this.DataHoraFim.HasValue && this.DataHoraFim <= this.DataHoraInicio)
                _inconformidades.Add(new RegraInvalida("Data Fim deve ser maior que a Data de Início.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosAgenda>(x => x.DataHoraFim), 8));
            
        }

        /// <summary>
        /// Another row conflicts when it has the same project, the same responsible and exactly the
        /// same start time. The end time plays no part in the match.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            // Leaving out this entry's own Cod keeps an update from matching its own stored row.
            var itens = from agenda in _db.crm_TAB_ProjetosAgenda
                        where agenda.Cod != this.Cod
                        && agenda.CodProjetos == this.CodProjetos
                        && agenda.CodUsuariosResponsavel == this.CodUsuariosResponsavel
                        && agenda.DataHoraInicio == this.DataHoraInicio
                        select agenda;
            // The message shows the contact's Descricao when TAB_Contatos is loaded and the
            // numeric key otherwise.
            if (itens.Count() > 0)
                _inconformidades.Add(new RegraInvalida(
                                     string.Format("Agenda [Data Hora Início: {0}{1}], já criada para esse responsável [{2}].",
                                                   Evvavex.Util.FormatHelper.DataHora(this.DataHoraInicio),
                                                   this.DataHoraFim == DateTime.MinValue ? string.Empty : " - Data Hora Fim: " + Evvavex.Util.FormatHelper.DataHora(this.DataHoraFim),
                                                   this.TAB_Contatos == null ? this.CodUsuariosResponsavel.ToString() : this.TAB_Contatos.Descricao),
                                                   Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosAgenda>(x => x.CodUsuariosResponsavel),
                                                   8));

        }

        public crm_TAB_ProjetosAgenda()
        {
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodProjetos { get; set; }
        public int CodUsuariosResponsavel { get; set; }
        public string Descricao { get; set; }
        public DateTime DataHoraInicio { get; set; }
        public DateTime? DataHoraFim { get; set; }

        public virtual crm_TAB_Projetos crm_TAB_Projetos { get; set; }
        public virtual TAB_Contatos TAB_Contatos { get; set; }
    }
}
