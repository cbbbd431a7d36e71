/*
 * Validates the link between an employee and an auxiliary manager, who is also an employee. These
 * checks throw RegraDeNegocioException at the first failure instead of collecting inconformities.
 * As a result, the include hook stops before the duplicate query when either code is 0.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using Jalritor.Util.UI.Mensagens;
    using Jalritor.Util.UI.Mensagens.Exception;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Linq;
    using Evvavex.Util;

    public partial class TAB_FuncionariosGerentesAuxiliares : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            this.Validar();
        }

        protected override void ValidarAoIncluir()
        {
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {

        }

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {

        }

        private void ValidarCampos()
        {
            // The employee must already be saved, since its code is 0 until then;
            // AttributeValidation carries the field name with the message.
            if (CodFuncionarios == 0) throw new RegraDeNegocioException("Para adicionar Gerentes Auxiliares, o funcionário deve estar gravado.", new AttributeValidation("Funcionario"));
            if (CodFuncionariosGerentesAuxiliares == 0) throw new RegraDeNegocioException("Informe o Gerente Auxiliar.", new AttributeValidation("FuncionarioGerenteAuxiliar"));
        }

        private void ValidarRegistroDuplicado()
        {
            // Queries the database for an existing row with the same employee and manager pair. A
            // repeated pair throws, while the same manager linked to another employee is allowed.
            if (_db.TAB_FuncionariosGerentesAuxiliares.Where(x => x.CodFuncionarios == CodFuncionarios && x.CodFuncionariosGerentesAuxiliares == CodFuncionariosGerentesAuxiliares).Any())
                throw new RegraDeNegocioException("Gerente Auxiliar já vinculado a este Funcionário.");
        }

        #region Atributos

        public int Cod { get; set; }

        public int CodFuncionarios { get; set; }

        public int CodFuncionariosGerentesAuxiliares { get; set; }

        #endregion

        #region Relacionamentos

        /// <summary>
        /// Two references to TAB_Funcionarios: the employee owning the link and the employee acting
        /// as auxiliary manager.
        /// </summary>
        public virtual TAB_Funcionarios TAB_Funcionarios { get; set; }

        public virtual TAB_Funcionarios TAB_Funcionarios_GerentesAuxiliares { get; set; }

        #endregion
    }
}
