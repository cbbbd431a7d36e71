/*
 * Validates the mapping between an ERP employee (CodFuncionarios) and the identifier an e-commerce
 * uses for it (IntegracaoID), then writes an audit entry. Validar sets the validation type and
 * context, runs the inherited Validar(), and afterwards calls Auditoria.Gravar with the record's
 * Cod. On insert and update the field checks and the duplicate query all run. Each failure adds a
 * RegraInvalida to _inconformidades instead of stopping.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ECommerceFuncionarios : EntidadeRN, IEntidade
    {
        #region Validar

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            this.Validar();
            // The audit text begins with Excluiu when auditoriaAcao equals Auditoria.Acao.Excluiu,
            // and with Gravou for any other value. Cod appears inside the text and is also passed
            // as its own argument.
            new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} E-Commerce. [{Cod.ToString()}, Funcionário E-Commerce]", "E-Commerce", Cod.ToString(), string.Empty, false);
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

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
            // Zero means no employee was chosen.
            if (CodFuncionarios == 0) _inconformidades.Add(new RegraInvalida("Funcionário não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ECommerceFuncionarios>(x => x.CodFuncionarios)));
            // The text "0" counts as not filled in, the same as null, empty or whitespace.
            if (string.IsNullOrWhiteSpace(IntegracaoID) || IntegracaoID == "0") _inconformidades.Add(new RegraInvalida("Funcionário do e-commerce não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ECommerceFuncionarios>(x => x.IntegracaoID)));
            // An ID of exactly 100 characters passes. The null test keeps Length from being read
            // on a null ID.
            if (IntegracaoID != null && IntegracaoID.Length > 100) _inconformidades.Add(new RegraInvalida("Funcionário do e-commerce não pode ultrapassar 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ECommerceFuncionarios>(x => x.IntegracaoID)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Uniqueness is judged by e-commerce and IntegracaoID only, and CodFuncionarios is not
            // compared. The row with this record's own Cod is skipped, so an update does not find
            // itself.
            var RegistroDuplicado = (from ef in _db.TAB_ECommerceFuncionarios
                                     where ef.Cod != this.Cod &&
                                           ef.CodECommerce == this.CodECommerce &&
                                           ef.IntegracaoID == this.IntegracaoID
                                     select ef);

            if (RegistroDuplicado != null && RegistroDuplicado.Any())
            {
                this._inconformidades.Add(new RegraInvalida("Funcionário do e-commerce já cadastrado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ECommerceFuncionarios>(x => x.IntegracaoID)));
            }
        }
        #endregion

        public int Cod { get; set; }
        public int CodECommerce { get; set; }
        public string IntegracaoID { get; set; }
        public int CodFuncionarios { get; set; }

        public virtual TAB_ECommerce TAB_ECommerce { get; set; }
        public virtual TAB_Funcionarios TAB_Funcionarios { get; set; }
    }
}
