/*
 * Represents external access to a purchase order granted to one supplier (a row in TAB_Clientes),
 * identified by a token. It also owns the prices that supplier submits through that access. Insert
 * and update require a non-zero order key, a non-zero supplier key and a non-blank token. Cancel
 * and delete check nothing.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using System.Collections.Generic;
using Evvavex.Util;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;

    public class TAB_OrdemCompraAcessoExterno : EntidadeRN, IEntidade
    {
        #region Interface
        /// <summary>
        /// Stores the kind and the context for the inherited Validar().
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
        #endregion

        #region Sobrescritas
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
        #endregion

        #region Métodos 
        private void ValidarCampos()
        {
            // The keys are non-nullable ints, so 0 is treated as "not informed".
            if (CodOrdemCompras == 0)
                _inconformidades.Add(new RegraInvalida("Cotação de compra não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdemCompraAcessoExterno>(x => x.CodOrdemCompras)));

            if (CodClientes == 0)
                _inconformidades.Add(new RegraInvalida("Fornecedor não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdemCompraAcessoExterno>(x => x.CodClientes)));

            // Null, "" and whitespace-only tokens are all rejected. Neither the token's length nor
            // its uniqueness is checked here.
            if (String.IsNullOrWhiteSpace(Token))
                _inconformidades.Add(new RegraInvalida("Token não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdemCompraAcessoExterno>(x => x.Token)));
        }
        #endregion

        public TAB_OrdemCompraAcessoExterno()
        {
            // Starts with an empty price set so that new access rows can collect prices without a
            // null check.
            this.TAB_OrdemCompraPrecosExterno = new HashSet<TAB_OrdemCompraPrecosExterno>();
        }

        public int Cod { get; set; }
        public int CodOrdemCompras { get; set; }
        public int CodClientes { get; set; }
        public string Token { get; set; }

        public virtual TAB_OrdemCompra TAB_OrdemCompra { get; set; }
        public virtual TAB_Clientes TAB_Clientes { get; set; }
        public virtual ICollection<TAB_OrdemCompraPrecosExterno> TAB_OrdemCompraPrecosExterno { get; set; }
    }
}
