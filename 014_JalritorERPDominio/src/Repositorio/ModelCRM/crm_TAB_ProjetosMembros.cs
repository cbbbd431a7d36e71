/*
 * Holds one member of a project: a contact key in CodUsuariosResponsavel, an optional role text
 * and an optional commission percentage. Validar sets the inherited validation type and context,
 * calls the base's parameterless Validar and audits under "Membro Contrato". The audit names the
 * member by the contact's description or by its key. Include and update run AjustarCampos,
 * ValidarCampos and ValidarRegistroDuplicado in that order, so a commission of 0 is already null
 * when the percentage is checked. Nothing is checked on cancel or delete.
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
    public class crm_TAB_ProjetosMembros : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            Auditoria auditoria = new Auditoria(_db);
            // The audit text reads TAB_Contatos.Descricao and crm_TAB_Projetos.Descricao when those
            // navigations are loaded; without the contact it names its key, without the project
            // it leaves the project's name empty.
            string complemento = string.Format("{0} Membro [{1}] do Projeto [{2} - {3}]"
                                               , auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"
                                               , this.TAB_Contatos != null ? this.TAB_Contatos.Descricao : this.CodUsuariosResponsavel.ToString()
                                               , this.CodProjetos.ToString()
                                               , this.crm_TAB_Projetos != null ? this.crm_TAB_Projetos.Descricao : string.Empty);
            // The audit key is Cod, so the record is traced by the membership row rather than by
            // the contact.
            auditoria.Gravar(auditoriaAcao, complemento, "Membro Contrato", this.Cod.ToString());
        }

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

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {

        }

        /// <summary>
        /// A zero percentage is stored as null, so no commission and 0% are saved the same way.
        /// </summary>
        private void AjustarCampos()
        {
            if (this.PercentualComissao == 0)
                this.PercentualComissao = null;
        }

        /// <summary>
        /// A member counts as given through a non-zero key or an attached TAB_Contatos. The role is
        /// optional, and only its length, at most 100 characters, is checked.
        /// </summary>
        private void ValidarCampos()
        {
            if (this.CodProjetos == 0 && this.crm_TAB_Projetos == null)
                _inconformidades.Add(new RegraInvalida("Projeto não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosMembros>(x => x.CodProjetos), 3));
            if (this.CodUsuariosResponsavel == 0 && this.TAB_Contatos == null)
                _inconformidades.Add(new RegraInvalida("Membro não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosMembros>(x => x.CodUsuariosResponsavel), 3));
            if (!string.IsNullOrEmpty(this.Funcao) && this.Funcao.Length > 100)
                _inconformidades.Add(new RegraInvalida("Função inválida, a função pode conter no máximo 100 caracteres.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosMembros>(x => x.Funcao), 3));
            // Only values above 100 are rejected, so 100 passes and 100.5 fails.
            // ConversorHelper.Decimal converts the nullable value before the comparison.
            if (Evvavex.Util.ConversorHelper.Decimal(this.PercentualComissao) > 100)
                _inconformidades.Add(new RegraInvalida("O percentual não pode ser maior que 100.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosMembros>(x => x.PercentualComissao), 3));
        }

        /// <summary>
        /// A contact may appear only once per project, whatever its role or percentage. On an
        /// update the row's own Cod is left out so that it does not match itself.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            var itens = from mem in _db.crm_TAB_ProjetosMembros
                        where mem.Cod != this.Cod
                        && mem.CodProjetos == this.CodProjetos
                        && mem.CodUsuariosResponsavel == this.CodUsuariosResponsavel
                        select mem;
            // The message names the contact's description when TAB_Contatos is loaded and the key
            // otherwise, the same choice as in the audit text.
            if (itens.Count() > 0)
                _inconformidades.Add(new RegraInvalida(string.Format("Membro [{0}] já cadastrado.", this.TAB_Contatos != null ? this.TAB_Contatos.Descricao : this.CodUsuariosResponsavel.ToString()),
                                                       Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosMembros>(x => x.CodUsuariosResponsavel),
                                                       3));
        }

        public crm_TAB_ProjetosMembros()
        {
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodProjetos { get; set; }
        public int CodUsuariosResponsavel { get; set; }
        public string Funcao { get; set; }
        public decimal? PercentualComissao { get; set; }

        public virtual crm_TAB_Projetos crm_TAB_Projetos { get; set; }
        public virtual TAB_Contatos TAB_Contatos { get; set; }
    }
}
