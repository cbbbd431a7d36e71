/*
 * Maps a tag value to a template component name for one message-sending configuration ("De ->
 * Para"), pointing at both the configuration and the template component. Validar stores the
 * validation type and database context, runs the inherited Validar(), and then writes an audit
 * entry. Only insertion checks for duplicates within the same configuration. Update runs just the
 * empty adjustment and field helpers, and delete records nothing.
 */
using Evvavex.Serialization;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ConfiguradorEnvioMensagemDeParaTemplate : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // For Cod 5 and component "nome" the audit line reads "Gravou Configurador Envio
            // Mensagem De-Para Template [5 - nome]", or starts with "Excluiu" when auditoriaAcao
            // is Excluiu.
            new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Configurador Envio Mensagem De-Para Template [{Cod} - {NomeComponente}]", "ConfiguradorEnvioMensagemDeParaTemplate", Cod.ToString(), string.Empty, false);
        }

        #region Métodos Overrides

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
        }

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {
            
        }

        #endregion

        #region Cod

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        #endregion Cod

        #region ValorTag

        public string ValorTag { get; set; }

        #endregion ValorTag

        #region Finalidade

        public TipoConteudoMensagem Finalidade { get; set; }

        #endregion Finalidade

        #region NomeComponente
        public string NomeComponente { get; set; }

        #endregion NomeComponente

        #region CodTemplatesMensagensComponentes

        public int CodTemplatesMensagensComponentes { get; set; }

        #endregion CodTemplatesMensagensComponentes

        #region TAB_TemplatesMensagensComponentes

        /// <summary>
        /// This reference and the configurator reference below are not virtual, so EF lazy-loading
        /// proxies cannot fill them on access.
        /// </summary>
        public TAB_TemplatesMensagensComponentes TAB_TemplatesMensagensComponentes { get; set; }

        #endregion TAB_TemplatesMensagensComponentes

        #region CodConfiguradorEnvioMensagem

        public int CodConfiguradorEnvioMensagem { get; set; }

        #endregion CodConfiguradorEnvioMensagem

        #region TAB_ConfiguradorEnvioMensagem

        public TAB_ConfiguradorEnvioMensagem TAB_ConfiguradorEnvioMensagem { get; set; }

        #endregion TAB_ConfiguradorEnvioMensagem


        #region Validações

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
        }

        private void ValidarRegistroDuplicado()
        {
            IQueryable<TAB_ConfiguradorEnvioMensagemDeParaTemplate> query = _db.TAB_ConfiguradorEnvioMensagemDeParaTemplate.AsQueryable();
            // A conflict is either the same component name or the same tag within the same
            // configuration. The record's own Cod is not excluded, and insertion is the only
            // caller. Example: configuration 4 holds ("nome", "{{1}}"); a new row ("data",
            // "{{1}}") is flagged because the tag repeats.
            query = query.Where(x =>
                x.CodConfiguradorEnvioMensagem == CodConfiguradorEnvioMensagem &&
                (x.NomeComponente == NomeComponente || x.ValorTag == ValorTag));

            if (query.Any())
            {
                // The message is attached to ValorTag even when the match was on the component
                // name.
                _inconformidades.Add(new RegraInvalida($"Já existe uma configuração 'De -> Para' com essas informações.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConfiguradorEnvioMensagemDeParaTemplate>(x => x.ValorTag)));
            }
        }

        #endregion Validações

    }

}
