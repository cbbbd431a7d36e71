/*
 * Validates a highlight entry of an e-commerce before it is included or updated. Validar stores
 * the validation mode and database context in inherited fields and then runs the inherited
 * Validar. The include and update hooks apply the same field checks, and failures are collected in
 * _inconformidades instead of being thrown.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Collections.Generic;
    using Jalritor.Util;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util.UI;
    using Jalritor.Util.UI.Mensagens;
    using Jalritor.Util.UI.Mensagens.Exception;
    using Evvavex.Util;

    public partial class TAB_EcommerceDestaques : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            this.Validar();
        }

        protected override void ValidarAoIncluir()
        {
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {

        }

        private void ValidarCampos()
        {

            // Descricao must hold 1 to 200 characters: a 201-character text gets the size message
            // and an empty one gets the missing message, each recorded against the Descricao
            // property name.
            if (Descricao.Length > 200)
                _inconformidades.Add(new RegraInvalida("Descrição maior do que o permitido.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EcommerceDestaques>(x => x.Descricao)));

            if (!(Descricao.Length > 0))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EcommerceDestaques>(x => x.Descricao)));
        }

        private void ValidarRegistroDuplicado()
        {
        }


        #region Construtores

        /// <summary>
        /// Starts the product collection as an empty set, so a new highlight can be enumerated or
        /// filled before any product is linked.
        /// </summary>
        public TAB_EcommerceDestaques()
        {
            this.TAB_ProdutosECommerce = new HashSet<TAB_ProdutosECommerce>();
        }

        #endregion

        #region Atributos

        public int Cod { get; set; }

        public string Descricao { get; set; }

        public int CodEcommerce { get; set; }

        #endregion

        #region Relacionamentos

        public virtual TAB_ECommerce TAB_ECommerce { get; set; }
        public virtual ICollection<TAB_ProdutosECommerce> TAB_ProdutosECommerce { get; set; }

        #endregion
    }
}
