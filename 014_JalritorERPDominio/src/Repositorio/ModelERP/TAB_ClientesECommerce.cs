/*
 * Validates the link between a client and an e-commerce record before it is inserted or updated.
 * Validar stores the validation type and the DataBaseEntities context in inherited fields, then
 * runs the inherited Validar(). The insert and update overrides run the same field check and
 * duplicate query. Each problem is added to _inconformidades as a RegraInvalida rather than
 * stopping the checks. Cancel and delete add no checks.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Evvavex.Util;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ClientesECommerce : EntidadeRN, IEntidade
    {
        #region Validar

        /// <summary>
        /// Both fields are set before the inherited Validar() runs because the duplicate query
        /// reads _db.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            this.Validar();
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            VerificaRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            VerificaRegistroDuplicado();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }

        private void AjustarCampos()
        { }

        private void ValidarCampos()
        {
            // A zero code is accepted when the related object is attached, so CodECommerce 0 with
            // TAB_ECommerce set passes. Both checks always run, so two messages can be recorded
            // together.
            if (CodECommerce <= 0 && TAB_ECommerce == null) _inconformidades.Add(new RegraInvalida("Código do e-commerce não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesECommerce>(x => x.CodECommerce)));
            if (CodClientes <= 0 && TAB_Clientes == null) _inconformidades.Add(new RegraInvalida("Código do cliente não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesECommerce>(x => x.CodClientes)));
        }
        private void VerificaRegistroDuplicado()
        {
            // Each pair of CodECommerce and CodClientes may appear once. The row carrying this
            // record's own Cod is excluded, so an update does not match itself, and when Cod is 0
            // every stored row is compared.
            var RegistroDuplicado = (from cliE in _db.TAB_ClientesECommerce
                                     where cliE.Cod != this.Cod &&
                                           cliE.CodECommerce == this.CodECommerce &&
                                           cliE.CodClientes == this.CodClientes
                                     select cliE);

            if (RegistroDuplicado != null && RegistroDuplicado.Any())
            {
                this._inconformidades.Add(new RegraInvalida("Cliente e-commerce já cadastrado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesECommerce>(x => x.CodClientes)));
            }
        }
        #endregion

        public int Cod { get; set; }
        public int CodECommerce { get; set; }
        public int CodClientes { get; set; }
        public string CodigoClienteIntegracao { get; set; }

        public virtual TAB_ECommerce TAB_ECommerce { get; set; }
        public virtual TAB_Clientes TAB_Clientes { get; set; }
    }
}
