/*
 * Checks a link between a product and a state integration type and code before it is saved, then
 * writes an audit entry. Validar stores the validation type and database context and runs the
 * inherited Validar(). The insert and update hooks check the required values, then query for
 * another row with the same product and type. Failures are added to the inherited inconformity
 * list.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ProdutosSementesIntegracoesEstaduais : EntidadeRN, IEntidade
    {
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public int QuantidadeVolumeEmbalagem { get; set; }
        public TipoIntegracao TipoIntegracaoEstadual { get; set; }
        public int CodIntegracaoEstadual { get; set; }
        public string DescricaoIntegracaoEstadual { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();

            // The audit text starts with "Excluiu" only when the inherited action is Excluiu,
            // otherwise with "Gravou". It then adds the type's enum description and the state
            // code, and uses the row's Cod as the audit key.
            new RegrasDeNegocio.Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Produto Integração Estados [{Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(TipoIntegracaoEstadual, true)} - {CodIntegracaoEstadual}]", "Produto Integração Estados", Cod.ToString(), "", false);
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        #region Métodos

        private void ValidarCampos()
        {
            // Either the key or the navigation object counts as a product. A product that is still
            // being created with this row passes while its key is 0.
            if (CodProdutos == 0 && TAB_Produtos == null)
                _inconformidades.Add(new RegraInvalida("Produto não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosSementesIntegracoesEstaduais>(x => x.CodProdutos)));

            // Nenhum is the enum's empty value and is rejected like a missing type.
            if (TipoIntegracaoEstadual == TipoIntegracao.Nenhum)
                _inconformidades.Add(new RegraInvalida("Tipo de Integração não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosSementesIntegracoesEstaduais>(x => x.TipoIntegracaoEstadual)));

            if (CodIntegracaoEstadual == 0)
                _inconformidades.Add(new RegraInvalida("Código Integração não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosSementesIntegracoesEstaduais>(x => x.CodIntegracaoEstadual)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Cod != Cod leaves out the row being edited. Only the product and the type are
            // compared. If product 4 already has a type with code 10, adding that type again with
            // code 20 fails. The message is attached to CodIntegracaoEstadual.
            var regra = from integracoes in _db.TAB_ProdutosSementesIntegracoesEstaduais
                        where 
                            integracoes.Cod != Cod &&
                            integracoes.CodProdutos == CodProdutos
                            &&
                            integracoes.TipoIntegracaoEstadual == TipoIntegracaoEstadual
                        select integracoes;

            if (regra.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida($"Tipo de Integração já associado ao produto.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosSementesIntegracoesEstaduais>(x => x.CodIntegracaoEstadual)));
            }
        }

        #endregion
    }
}
