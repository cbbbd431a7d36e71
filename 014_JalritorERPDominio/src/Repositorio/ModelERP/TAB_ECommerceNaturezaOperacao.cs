/*
 * Validates the mapping between an ERP natureza de operação (CodNaturezaOperacao) and the
 * identifier an e-commerce uses for it (IntegracaoID), then records an audit entry. Validar stores
 * the validation type and context, runs the inherited Validar(), and then calls Auditoria.Gravar
 * tagged with the record's Cod. Insert and update share the same steps: field checks followed by a
 * duplicate query against the context. Every failed rule is appended to _inconformidades, so
 * several messages can be returned at once.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ECommerceNaturezaOperacao : EntidadeRN, IEntidade
    {
        #region Validar

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            this.Validar();
            // The message starts with Excluiu only when auditoriaAcao is Auditoria.Acao.Excluiu;
            // every other action is written as Gravou. The section is always "E-Commerce" and the
            // key is Cod as text.
            new Auditoria(_db).Gravar(auditoriaAcao,
                                           $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} E-Commerce. [{Cod.ToString()}, Natureza de Operação E-Commerce]",
                                           "E-Commerce",
                                           Cod.ToString(),
                                           string.Empty,
                                           false);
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
            // Zero means no natureza de operação was selected. This check and the next both run,
            // so up to two messages can be added.
            if (CodNaturezaOperacao == 0) _inconformidades.Add(new RegraInvalida("Natureza de Operação não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ECommerceNaturezaOperacao>(x => x.CodNaturezaOperacao)));
            // IntegracaoID "0" is rejected like a blank value. No maximum length is checked for
            // this entity.
            if (string.IsNullOrWhiteSpace(IntegracaoID) || IntegracaoID == "0") _inconformidades.Add(new RegraInvalida("Natureza de Operação do e-commerce não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ECommerceNaturezaOperacao>(x => x.IntegracaoID)));
        }

        private void ValidarRegistroDuplicado()
        {
            // A given IntegracaoID may be mapped once per CodECommerce, whatever
            // CodNaturezaOperacao it points to. Rows with this record's own Cod are left out, so
            // saving changes to an existing mapping does not flag itself.
            var RegistroDuplicado = (from ep in _db.TAB_ECommerceNaturezaOperacao
                                     where ep.Cod != this.Cod &&
                                           ep.CodECommerce == this.CodECommerce &&
                                           ep.IntegracaoID == this.IntegracaoID
                                     select ep);

            if (RegistroDuplicado != null && RegistroDuplicado.Any())
            {
                this._inconformidades.Add(new RegraInvalida("Natureza de Operação do e-commerce já cadastrada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ECommerceNaturezaOperacao>(x => x.IntegracaoID)));
            }
        }
        #endregion

        public int Cod { get; set; }
        public int CodECommerce { get; set; }
        public string IntegracaoID { get; set; }
        public int CodNaturezaOperacao { get; set; }

        public virtual TAB_ECommerce TAB_ECommerce { get; set; }
        public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
    }
}
