/*
 * Validates the mapping between an ERP price table (CodProdutosPrecosTipos) and the identifier an
 * e-commerce uses for it (IntegracaoID), then writes an audit entry. Validar sets the validation
 * type and context, runs the inherited Validar(), and afterwards records the action through
 * Auditoria.Gravar. On insert and update, both field checks and then the duplicate query run. All
 * findings are collected in _inconformidades.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ECommerceProdutosPrecosTipos : EntidadeRN, IEntidade
    {
        #region Validar

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            this.Validar();
            // The description reads Excluiu for Auditoria.Acao.Excluiu and Gravou otherwise, and
            // labels the row as a price table entry.
            new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} E-Commerce. [{Cod.ToString()}, Tabela de Preço E-Commerce]", "E-Commerce", Cod.ToString(), string.Empty, false);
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
            // A zero code means no price table was chosen.
            if (CodProdutosPrecosTipos == 0) _inconformidades.Add(new RegraInvalida("Tabela de preço não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ECommerceProdutosPrecosTipos>(x => x.CodProdutosPrecosTipos)));
            // Null, blank and the text "0" all count as a missing identifier.
            if (string.IsNullOrWhiteSpace(IntegracaoID) || IntegracaoID == "0") _inconformidades.Add(new RegraInvalida("Tabela de preço do e-commerce não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ECommerceProdutosPrecosTipos>(x => x.IntegracaoID)));
        }

        private void ValidarRegistroDuplicado()
        {
            // The match is on CodECommerce and IntegracaoID, excluding this record's Cod. With Cod
            // 0, any stored row with the same pair counts as a duplicate.
            var RegistroDuplicado = (from ep in _db.TAB_ECommerceProdutosPrecosTipos
                                     where ep.Cod != this.Cod &&
                                           ep.CodECommerce == this.CodECommerce &&
                                           ep.IntegracaoID == this.IntegracaoID
                                     select ep);

            if (RegistroDuplicado != null && RegistroDuplicado.Any())
            {
                this._inconformidades.Add(new RegraInvalida("Tabela de preço do e-commerce já cadastrada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ECommerceProdutosPrecosTipos>(x => x.IntegracaoID)));
            }
        }
        #endregion

        public int Cod { get; set; }
        public int CodECommerce { get; set; }
        public string IntegracaoID { get; set; }
        public int CodProdutosPrecosTipos { get; set; }

        public virtual TAB_ECommerce TAB_ECommerce { get; set; }
        public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }
    }
}
