// Validation of TAB_ContratosGraosReferenciasContratosGraosCPR (a sale contract's reference to a
// purchase/CPR contract) that RegrasDeNegocio/Graos/ContratosGraos/ReferenciasContratosGraosCompraCPR
// calls before saving.
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ContratosGraosReferenciasContratosGraosCPR : EntidadeRN
    {
        /// <summary>
        /// Stores the validation type and the context in the base class's fields, then runs the
        /// base Validar, which reaches the overrides below. _db has to be set first, because
        /// ValidarCampos queries it.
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
        /// Inserts and updates run the same checks, so a reference is checked the same way whether
        /// it is new or edited.
        /// </summary>
        private void ValidarCampos()
        {
            // The ?? 0 turns null into 0, so a null, zero or negative code all add the same
            // inconformity.
            if ((CodContratosGraos ?? 0) <= 0) _inconformidades.Add(new RegraInvalida("Contrato de venda não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ContratosGraosReferenciasContratosGraosCPR>(x => x.CodContratosGraos)));
            if ((CodContratosGraosCPR ?? 0) <= 0) _inconformidades.Add(new RegraInvalida("Contrato de compra/CPR não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ContratosGraosReferenciasContratosGraosCPR>(x => x.CodContratosGraosCPR)));

            // Duplicate check that leaves out the row's own Cod, so saving an existing reference
            // does not count itself. Example: a stored row (Cod 5, venda 10, CPR 20) flags a new
            // 10/20 pair, while re-saving row 5 passes. AsNoTracking queries the database, so
            // pairs that are only added to the context and not yet saved are not seen.
            if (_db.TAB_ContratosGraosReferenciasContratosGraosCPR.AsNoTracking().Any(x => x.Cod != Cod && x.CodContratosGraos == CodContratosGraos && x.CodContratosGraosCPR == CodContratosGraosCPR))
                _inconformidades.Add(new RegraInvalida("Contrato de compra/CPR já referenciado neste contrato de venda.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ContratosGraosReferenciasContratosGraosCPR>(x => x.CodContratosGraosCPR)));
        }
    }
}
