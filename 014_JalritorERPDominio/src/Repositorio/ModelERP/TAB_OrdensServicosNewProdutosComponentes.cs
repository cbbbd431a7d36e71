/*
 * Represents a component product and quantity, with an optional lot, under a service-order
 * product, and checks it before saving. Validar stores the validation kind and context, then runs
 * the inherited validation. Insert and update both require a parent service-order product, a
 * product and a positive quantity. No duplicate check, audit entry or delete rule exists here.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util.UI;

    public class TAB_OrdensServicosNewProdutosComponentes : EntidadeRN, IEntidade
    {
        public int Cod { get; set; }
        public int CodOrdensServicosNewProdutos { get; set; }
        public int CodProdutos { get; set; }
        public decimal Quantidade { get; set; }
        public string Lote { get; set; }
        public virtual TAB_OrdensServicosNewProdutos TAB_OrdensServicosNewProdutos { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }

        #region IEntidade

        public void Validar(Jalritor.Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            this.Validar();
        }

        #endregion

        #region Métodos de Validação

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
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
            // Either the key or the navigation object satisfies the rule. A component attached to
            // a parent not yet saved, with its key still 0, passes as long as
            // TAB_OrdensServicosNewProdutos is set.
            if ((CodOrdensServicosNewProdutos == 0) && TAB_OrdensServicosNewProdutos == null)
            {
                _inconformidades.Add(new RegraInvalida("Produto da ordem de serviço não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdensServicosNewProdutosComponentes>(x => x.CodOrdensServicosNewProdutos)));
            }
            if ((CodProdutos == 0) && TAB_Produtos == null)
            {
                _inconformidades.Add(new RegraInvalida("Produto não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdensServicosNewProdutosComponentes>(x => x.CodProdutos)));
            }
            // Zero and negative quantities are both rejected: 0.5 passes, while 0 or -1 adds an
            // inconformidade. Lote has no rule.
            if (Quantidade <= 0M)
            {
                _inconformidades.Add(new RegraInvalida("Quantidade não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdensServicosNewProdutosComponentes>(x => x.Quantidade)));
            }
        }

        #endregion
    }
}
