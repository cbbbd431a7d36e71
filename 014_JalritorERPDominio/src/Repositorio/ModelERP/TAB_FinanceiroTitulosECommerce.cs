/*
 * Links a financial title to an e-commerce channel and holds the code, error text and date
 * produced by the integration. Validar stores the validation kind and context and runs the
 * inherited Validar. On insert and update, only the two references are checked.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_FinanceiroTitulosECommerce : EntidadeRN, IEntidade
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
            ValidarCampos();
            VerificaRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            VerificaRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
            // Each reference passes when either its key is positive or its navigation object is
            // set, so both can be new objects in the same context before any keys exist.
            if (CodECommerce <= 0 && TAB_ECommerce == null)
                _inconformidades.Add(new RegraInvalida("Código do e-commerce não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroTitulosECommerce>(x => x.CodECommerce)));

            if (CodFinanceiroTitulos <= 0 && TAB_FinanceiroTitulos == null)
                _inconformidades.Add(new RegraInvalida("Código do título não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroTitulosECommerce>(x => x.CodFinanceiroTitulos)));

        }

        private void VerificaRegistroDuplicado()
        {
            
        }

        public int Cod { get; set; }
        public int CodFinanceiroTitulos { get; set; }
        public int CodECommerce { get; set; }
        /// <summary>
        /// CodigoTituloIntegracao, ErroIntegracao and DataIntegracao are not validated.
        /// DataIntegracao is nullable, so a row may have no integration date.
        /// </summary>
        public string CodigoTituloIntegracao { get; set; }
        public string ErroIntegracao { get; set; }
        public DateTime? DataIntegracao { get; set; }

        public virtual TAB_ECommerce TAB_ECommerce { get; set; }
        public virtual TAB_FinanceiroTitulos TAB_FinanceiroTitulos { get; set; }
    }
}
