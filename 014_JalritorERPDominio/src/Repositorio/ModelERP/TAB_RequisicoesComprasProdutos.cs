/*
 * Validation for one product line of a purchase requisition. Validar stores the validation type
 * and context, then runs the inherited Validar(). Insert and update require a product and a
 * positive quantity, and the other hooks add nothing. Observacao and the keys to the requisition
 * and user are optional and are not checked.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
using System;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.NF_e.Entidade;
    using Jalritor.Util;
    
    public class TAB_RequisicoesComprasProdutos : EntidadeRN, IEntidade
    {
        /// <summary>
        /// pagina is accepted but unused here, and no audit entry is written.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, string pagina = "")
        {
            this._tipoDeValidacao = tipoDeValidacao;
            this._db = db;
            this.Validar();
        }
        protected override void ValidarAoIncluir()
        {
            this.AjustarCampos();
            this.ValidarCampos();
        }
        protected override void ValidarAoAtualizar()
        {
            this.AjustarCampos();
            this.ValidarCampos();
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
            if (this.CodProdutos == 0)
                _inconformidades.Add(new RegraInvalida("Produto é obrigatório e não foi informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RequisicoesComprasProdutos>(x => x.CodProdutos)));

            // Negative quantities also fail, under the same "not informed" message. Both -1 and 0
            // give this error, while 0.5 passes.
            if (this.Quantidade <= 0)
                _inconformidades.Add(new RegraInvalida("Quantidade é obrigatória e não foi informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RequisicoesComprasProdutos>(x => x.Quantidade)));

        }

        public TAB_RequisicoesComprasProdutos()
        {
        }

        public int Cod { get; set; }
        public Nullable<int> CodRequisicoesCompras { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public int CodProdutos { get; set; }
        public string Observacao { get; set; }
        /// <summary>
        /// Quantidade is a decimal, so fractional amounts are allowed.
        /// </summary>
        public decimal Quantidade { get; set; }

        public virtual TAB_Produtos TAB_Produtos { get; set; }
        public virtual TAB_RequisicoesCompras TAB_RequisicoesCompras { get; set; }
    }
}
