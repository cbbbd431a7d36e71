/*
 * Validates a service order through EntidadeRN. Validar(tipo, db) stores the operation and context
 * and then calls the parameterless Validar. The insert and update hooks overridden here both run
 * the same field checks, so a new order and an edited one face identical rules.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Validation of a service order before it is saved (the Auryn integration validates the order it
    /// opens): company, customer and order type must be informed.
    /// </summary>
    public partial class TAB_OrdensServicosNew : EntidadeRN, IEntidade
    {
        /// <summary>
        /// The operation and context are set before Validar() so the hooks can read them.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
        }

        /// <summary>
        /// Each missing key adds one RegraInvalida to _inconformidades and checking goes on, so one
        /// pass reports every failure. For example, CodClientes = 0 with CodEmpresas = null yields
        /// two entries.
        /// </summary>
        private void ValidarCampos()
        {
            // ?? 0 maps null to 0, so one <= 0 test rejects null, zero and negative keys.
            if ((CodEmpresas ?? 0) <= 0)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdensServicosNew>(x => x.CodEmpresas)));

            if ((CodClientes ?? 0) <= 0)
                _inconformidades.Add(new RegraInvalida("Cliente não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdensServicosNew>(x => x.CodClientes)));

            if ((CodOrdensServicosNewTipos ?? 0) <= 0)
                _inconformidades.Add(new RegraInvalida("Tipo da ordem de serviço não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdensServicosNew>(x => x.CodOrdensServicosNewTipos)));
        }
    }
}
