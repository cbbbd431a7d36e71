/*
 * Holds one e-commerce status pairing, a system status text and an integration status text under a
 * CodECommerce, and checks it before saving. Validar stores the validation kind and database
 * context in inherited fields, runs the inherited validation, then writes an audit entry. On
 * insert and update the record must have both texts, and no other row may have the same
 * integration status for the same CodECommerce. Cancel and delete add no rules.
 */
using System;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using EnumHelper = Evvavex.Util.EnumHelper;
using ReflectionHelper = Evvavex.Util.ReflectionHelper;

using Jalritor.Util.UI;
using Jalritor.Util.Report;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_EcommerceStatusIntegracao : EntidadeRN, IEntidade
    {
        public int Cod { get; set; }
        public int CodECommerce { get; set; }

        public string StatusSistema { get; set; }
        public string StatusIntegracao { get; set; }
        public virtual TAB_ECommerce TAB_ECommerce { get; set; }
        #region IEntidade

        /// <summary>
        /// The audit record below is written once validation returns, whatever inconformidades were
        /// collected. It is labelled "Excluiu" only when the inherited auditoriaAcao is
        /// Acao.Excluiu, and "Gravou" otherwise.
        /// </summary>
        public void Validar(Jalritor.Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            // Runs the inherited validation with the kind and context just stored; _db must be
            // assigned first because ValidarRegistroDuplicado queries it.
            this.Validar();

            //Auditoria
            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} E-Commerce. [{1}, {2}]", (auditoriaAcao == Auditoria.Acao.Excluiu) ? "Excluiu" : "Gravou", Cod.ToString(), StatusIntegracao), "E-Commerce", Cod.ToString(), string.Empty, false);
        }

        #endregion

        #region Métodos de Validação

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
            // string.IsNullOrEmpty treats null and "" alike, so text made only of spaces passes.
            if (string.IsNullOrEmpty(StatusIntegracao))
                _inconformidades.Add(new RegraInvalida("Descrição do Status de Integração não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EcommerceStatusIntegracao>(x => x.StatusIntegracao)));

            if (string.IsNullOrEmpty(StatusSistema))
                _inconformidades.Add(new RegraInvalida("Descrição do Status não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EcommerceStatusIntegracao>(x => x.StatusSistema)));
        
        }

        private void ValidarRegistroDuplicado()
        {
            // Excluding the row's own Cod lets an update keep its current status. For example, row
            // 5 with CodECommerce 2 and status "X" does not collide with itself, but a new row
            // (Cod 0) with the same pair counts 1 and is rejected.
            var result = from ec in _db.TAB_EcommerceStatusIntegracao where ec.Cod != Cod && ec.CodECommerce == CodECommerce && ec.StatusIntegracao == StatusIntegracao select ec;
            if (result != null && result.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(string.Format("O Status de integração {0} já cadastrado.", StatusIntegracao), ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EcommerceStatusIntegracao>(x => x.StatusIntegracao)));
            }
        }
        #endregion
    }
}
