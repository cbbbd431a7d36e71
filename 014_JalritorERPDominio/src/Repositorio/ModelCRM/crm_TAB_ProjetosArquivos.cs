/*
 * Holds a file entry of a project, with a description and a text in Arquivo, and checks both
 * before saving. Validar sets the inherited validation type and context, calls the base's
 * parameterless Validar and writes an audit entry under "Arquivos Projetos", keyed by Cod. Include
 * and update both run AjustarCampos, ValidarCampos and ValidarRegistroDuplicado. Only
 * ValidarCampos adds rules, so two entries with the same description or the same file text are
 * accepted.
 */
using System.ComponentModel.DataAnnotations.Schema;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    public class crm_TAB_ProjetosArquivos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, bool obrigarMotivo = true)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            // Runs the include, update or delete checks before the audit entry is written. The
            // audit text reads crm_TAB_Projetos.Descricao when that navigation is present.
            Validar();

            Auditoria auditoria = new Auditoria(_db);
            // The text starts with "Excluiu" only for Auditoria.Acao.Excluiu and with "Gravou" for
            // any other action. A project that is not loaded leaves its name empty.
            string complemento = string.Format("{0} Arquivo [{1}] do Projeto [{2} - {3}]"
                                               , auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"
                                               , this.Descricao
                                               , this.CodProjetos.ToString()
                                               , this.crm_TAB_Projetos != null ? this.crm_TAB_Projetos.Descricao : string.Empty);
            auditoria.Gravar(auditoriaAcao, complemento, "Arquivos Projetos", this.Cod.ToString());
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

        /// <summary>
        /// Cancel and delete add no rules, so this class never prevents removing a file entry.
        /// </summary>
        protected override void ValidarAoExcluir()
        {
            
        }

        private void AjustarCampos()
        {
            
        }

        /// <summary>
        /// Descricao and Arquivo follow the same rules. Null or empty counts as missing, and more
        /// than 100 characters is too long, so a 100-character value passes. Unlike the agenda
        /// description, a value made only of spaces is accepted here.
        /// </summary>
        private void ValidarCampos()
        {
            // The project counts as given through a non-zero CodProjetos or an attached
            // crm_TAB_Projetos.
            if (this.CodProjetos == 0 && this.crm_TAB_Projetos == null)
                _inconformidades.Add(new RegraInvalida("Projeto não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosArquivos>(x => x.CodProjetos),5));
            if (string.IsNullOrEmpty(this.Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosArquivos>(x => x.Descricao), 5));
            else if (this.Descricao.Length > 100)
                _inconformidades.Add(new RegraInvalida("Descrição inválida, a descrição pode conter no máximo 100 caracteres.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosArquivos>(x => x.Descricao), 5));
            if (string.IsNullOrEmpty(this.Arquivo))
                _inconformidades.Add(new RegraInvalida("Arquivo não informado", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosArquivos>(x => x.Arquivo), 5));
            else if (this.Arquivo.Length > 100)
                _inconformidades.Add(new RegraInvalida("Arquivo inválido, o arquivo pode conter no máximo 100 caracteres.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosArquivos>(x => x.Arquivo), 5));
        }

        private void ValidarRegistroDuplicado()
        {
            
        }

        public crm_TAB_ProjetosArquivos()
        {
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodProjetos { get; set; }
        public string Descricao { get; set; }
        public string Arquivo { get; set; }

        public virtual crm_TAB_Projetos crm_TAB_Projetos { get; set; }
    }
}
