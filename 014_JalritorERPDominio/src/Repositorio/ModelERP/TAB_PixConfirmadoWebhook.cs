/*
 * Records a PIX payment confirmed by webhook: transaction id, amount, date, payer document and
 * name, and an optional bank code. Validar stores the validation type and context and runs the
 * inherited Validar() without writing an audit entry. Only the insert hook also calls
 * AjustarCamposAoIncluir, but every adjusting and checking method is empty, so nothing is changed
 * or rejected.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_PixConfirmadoWebhook : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }
        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            AjustarCamposAoIncluir();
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

        #region ajustes
        private void AjustarCamposAoIncluir()
        {
        }
        private void AjustarCampos()
        {
        }
        private void ValidarCampos()
        {
        }
        private void ValidarRegistroDuplicado()
        {
        }
        #endregion

        public int Cod { get; set; }
        public string IDTransacaoPix { get; set; }
        /// <summary>
        /// Valor and CodBancos are nullable, while Data is a plain DateTime and cannot be null.
        /// </summary>
        public decimal? Valor { get; set; }
        public DateTime Data { get; set; }
        public string CpfCnpjPagador { get; set; }
        public string NomePagador { get; set; }
        public int? CodBancos { get; set; }

        public TAB_PixConfirmadoWebhook()
        {
        }
    }
}
