// Validation of TAB_DescontosImpurezasFaixaPesos that the weight band rule
// (RegrasDeNegocio/Graos/DescontoImpureza/DescontoImpurezaFaixaPesos) calls before saving.
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_DescontosImpurezasFaixaPesos : EntidadeRN
    {
        /// <summary>
        /// Stores the validation type and the context in the base class's fields, then runs the
        /// base Validar, which reaches the two overrides below.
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
        /// Inserts and updates share these checks. Each failure adds one inconformity and does not
        /// stop the other check.
        /// </summary>
        private void ValidarCampos()
        {
            if (CodDescontoImpureza <= 0) _inconformidades.Add(new RegraInvalida("Desconto impureza não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_DescontosImpurezasFaixaPesos>(x => x.CodDescontoImpureza)));
            // Equal weights pass, so a band of one value is allowed. Example: PesoInicial 100 with
            // PesoFinal 100 passes, while PesoInicial 100 with PesoFinal 50 adds the inconformity
            // on PesoFinal.
            if (PesoFinal < PesoInicial) _inconformidades.Add(new RegraInvalida("Peso final deve ser maior ou igual ao peso inicial.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_DescontosImpurezasFaixaPesos>(x => x.PesoFinal)));
        }
    }
}
