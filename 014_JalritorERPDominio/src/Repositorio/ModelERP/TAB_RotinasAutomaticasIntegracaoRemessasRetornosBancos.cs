/*
 * Links a bank to an automatic remessas/retornos integration routine. Validar can optionally
 * require, through validarBancoLiquidacao, that the linked bank has a settlement bank set for
 * returns. The flag is kept in a field so that ValidarCampos can read it on inclusion and update.
 */
using System.ComponentModel.DataAnnotations.Schema;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos : EntidadeRN, IEntidade
    {
        /// <summary>
        /// This is false unless the caller asks for the check, so a Validar call with the default
        /// argument skips the settlement-bank check.
        /// </summary>
        private bool _validarBancoLiquidacao;

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, bool validarBancoLiquidacao = false)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            _validarBancoLiquidacao = validarBancoLiquidacao;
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

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void ValidarCampos()
        {
            // The value comes from the TAB_Bancos navigation, not from CodBancos, so the bank must
            // be loaded for the check to see it; ?. passes null when it is absent. The error is
            // attached to CodBancos because the missing setting belongs to the bank record.
            if (_validarBancoLiquidacao && ConversorHelper.Int(TAB_Bancos?.CodBancosLiquidacaoRetornos) == 0)
                _inconformidades.Add(new RegraInvalida("Banco para liquidação de retornos não informado no cadastro do banco.",
                    ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos>(x => x.CodBancos)));
        }

        public int Cod { get; set; }

        public int CodBancos { get; set; }

        public int CodRotinasAutomaticasIntegracaoRemessasRetornos { get; set; }

        public virtual TAB_Bancos TAB_Bancos { get; set; }

        public virtual TAB_RotinasAutomaticasIntegracaoRemessasRetornos TAB_RotinasAutomaticasIntegracaoRemessasRetornos { get; set; }
    }
}
