/*
 * Maps a tag value to a template component name for one automatic financial-alert routine. It has
 * the same De -> Para shape as the message-sending configurator but is scoped by routine code.
 * Validar stores the validation type and database context, runs the inherited Validar(), and then
 * writes an audit entry under the name ConfiguracaoAlertaFinanceiroDePara. Duplicate checking runs
 * only on insertion; update goes through empty helpers and delete records nothing.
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
    public class TAB_RotinasAutomaticasAlertaFinanceiroDePara : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // The verb is "Excluiu" only when auditoriaAcao is Excluiu, otherwise "Gravou". Cod 8
            // with component "valor" gives "Gravou Rotina Alerta Financeiro [8 - valor]".
            new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Rotina Alerta Financeiro [{Cod} - {NomeComponente}]", "ConfiguracaoAlertaFinanceiroDePara", Cod.ToString(), string.Empty, false);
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

  
        #region NomeComponente

        public string NomeComponente { get; set; }

        #endregion NomeComponente

        #region CodRotinasAutomaticasAlertaFinanceiro

        public int CodRotinasAutomaticasAlertaFinanceiro { get; set; }

        #endregion CodRotinasAutomaticasAlertaFinanceiro

        #region TAB_RotinasAutomaticasAlertaFinanceiro

        /// <summary>
        /// This and the template component reference below are declared non-virtual, so EF
        /// lazy-loading proxies do not load them on access.
        /// </summary>
        public TAB_RotinasAutomaticasAlertaFinanceiro TAB_RotinasAutomaticasAlertaFinanceiro { get; set; }

        #endregion TAB_RotinasAutomaticasAlertaFinanceiro


        #region CodTemplatesMensagensComponentes

        public int CodTemplatesMensagensComponentes { get; set; }

        #endregion CodTemplatesMensagensComponentes

        #region TAB_TemplatesMensagensComponentes

        public TAB_TemplatesMensagensComponentes TAB_TemplatesMensagensComponentes { get; set; }

        #endregion TAB_TemplatesMensagensComponentes


        #region Validações

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
        }

        private void ValidarRegistroDuplicado()
        {
            // Restricts the query to rows of the same routine first; the AsQueryable call leaves
            // the query unchanged.
            IQueryable<TAB_RotinasAutomaticasAlertaFinanceiroDePara> query = _db.TAB_RotinasAutomaticasAlertaFinanceiroDePara.Where(x => x.CodRotinasAutomaticasAlertaFinanceiro == CodRotinasAutomaticasAlertaFinanceiro).AsQueryable();
            // Within that routine, a repeated component name or a repeated tag is a conflict. The
            // record's own Cod is not excluded, and only insertion calls this. Example: with
            // ("valor", "{{2}}") stored for routine 2, a new ("valor", "{{3}}") is flagged on the
            // name.
            query = query.Where(x =>
                x.NomeComponente == NomeComponente || x.ValorTag == ValorTag);

            if (query.Any())
            {
                _inconformidades.Add(new RegraInvalida($"Já existe uma configuração 'De -> Para' com essas informações.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiroDePara>(x => x.ValorTag)));
            }
        }

        #endregion Validações

    }

}
