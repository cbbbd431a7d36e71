/*
 * Normalises an occurrence record on insert and update by turning default placeholder values into
 * nulls; no field, duplicate, cancel or delete rules are applied.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FinanceiroOcorrencias : EntidadeRN, IEntidade
    {
        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            base.Validar();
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
            // 0 and DateTime.MinValue are the types' default values, so they are mapped to null
            // and the optional keys and date are stored as absent; for example, CodBancos = 0
            // becomes null, while CodBancos = 5 is kept.
            if (CodFinanceiroTitulos == 0) CodFinanceiroTitulos = null;
            if (CodBancos == 0) CodBancos = null;
            if (Data == System.DateTime.MinValue) Data = null;
        }

        private void ValidarCampos() { }

        private void ValidarRegistroDuplicado() { }
    }
}
