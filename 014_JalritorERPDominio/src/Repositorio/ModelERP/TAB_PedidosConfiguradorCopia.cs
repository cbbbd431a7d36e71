/*
 * Stores a configuration for copying sales orders. For a source operation nature and a source
 * company it names the company, an optional client, employee, nature and price type, payment
 * settings, and flags for skipping values and notes. Validar records the validation kind and
 * context, runs the inherited validation, then writes an audit entry. On insert and update,
 * AjustarCampos first turns 0 keys into null. ValidarCampos then requires the source nature, the
 * company and, when a payment form is set, its condition and possibly its means. Finally the
 * duplicate check allows only one configuration per source nature and source company pair.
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
    public class TAB_PedidosConfiguradorCopia : EntidadeRN, IEntidade
    {
        public int Cod { get; set; }
        public Nullable<int> CodClientes { get; set; }
        public int CodEmpresas { get; set; }
        public Nullable<int> CodFuncionarios { get; set; }
        public Nullable<int> CodNaturezaOperacao { get; set; }
        public int CodNaturezaOperacaoPedidoOrigem { get; set; }
        public Nullable<int> CodEmpresasPedidoOrigem { get; set; }
        public Nullable<int> CodProdutosPrecosTipos { get; set; }
        public Nullable<bool> NaoCopiarValoresDescontosFreteAcrescimos { get; set; }
        public Nullable<bool> NaoCopiarObservacoes { get; set; }
        public Nullable<int> FormaPagamento { get; set; }
        public Nullable<int> CodMeiosPagamentos { get; set; }
        public Nullable<int> CodCondicoesPagamentos { get; set; }
        public virtual TAB_Clientes TAB_Clientes { get; set; }
        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Funcionarios TAB_Funcionarios { get; set; }
        public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
        public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }
        #region IEntidade

        public void Validar(Jalritor.Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            // _db must be set before this call because both the payment-means rule and the
            // duplicate check read it. The audit entry after it is written whenever validation
            // returns, and it describes the record by its source nature.
            this.Validar();

            //Auditoria
            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} Natureza [{1}]", (auditoriaAcao == Auditoria.Acao.Excluiu) ? "Excluiu" : "Gravou", CodNaturezaOperacaoPedidoOrigem.ToString()), "Configurador Cópia Pedidos", Cod.ToString(), "", false);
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
            // A 0 in an optional key means no choice, so these keys are stored as null rather than
            // 0.
            if (CodClientes == 0) CodClientes = null;
            if (CodFuncionarios == 0) CodFuncionarios = null;
            if (CodProdutosPrecosTipos == 0) CodProdutosPrecosTipos = null;
            if (CodNaturezaOperacao == 0) CodNaturezaOperacao = null;

            // A payment form of 0 clears the means and the condition too. For example,
            // FormaPagamento 0 with CodCondicoesPagamentos 7 ends with all three null, and
            // ValidarCampos then skips the payment block. A null FormaPagamento leaves the other
            // two untouched.
            if (FormaPagamento == 0)
            {
                FormaPagamento = null;
                CodMeiosPagamentos = null;
                CodCondicoesPagamentos = null;
            }
        }
        private void ValidarCampos()
        {
            // Both required keys are non-nullable, so 0 is the only missing value checked.
            if (CodNaturezaOperacaoPedidoOrigem == 0)
                _inconformidades.Add(new RegraInvalida("Natureza de Operação de Origem não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosConfiguradorCopia>(x => x.CodNaturezaOperacaoPedidoOrigem)));

            if (CodEmpresas == 0)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosConfiguradorCopia>(x => x.CodEmpresas)));

            // Lifted comparison makes null > 0 false, so this block runs only for a positive
            // payment form.
            if (FormaPagamento > 0)
            {
                // Means of payment is required only when the general configuration has
                // UsarMeiosPagamentos equal to 1. Like the condition check below, it fires only
                // for an explicit 0, because null compares unequal to 0.
                if (CodMeiosPagamentos == 0 && (_db.ConfGeral.UsarMeiosPagamentos == 1))
                    _inconformidades.Add(new RegraInvalida("Meio de Pagamento não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosConfiguradorCopia>(x => x.CodMeiosPagamentos)));

                if (CodCondicoesPagamentos == 0)
                    _inconformidades.Add(new RegraInvalida("Condição de Pagamento não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosConfiguradorCopia>(x => x.CodCondicoesPagamentos)));
            }
        }

        private void ValidarRegistroDuplicado()
        {
            // Excluding the row's own Cod keeps an update from matching itself. For example, an
            // existing row with nature 3 and company 1 blocks a new row with nature 3 and company
            // 1, but not one with company 2.
            var result = from pcc in _db.TAB_PedidosConfiguradorCopia where pcc.Cod != Cod && pcc.CodNaturezaOperacaoPedidoOrigem == CodNaturezaOperacaoPedidoOrigem && pcc.CodEmpresasPedidoOrigem == CodEmpresasPedidoOrigem select pcc;
            if (result.Count() > 0)
            {
                // The entry with empty text flags the company field, while the next entry carries
                // the message on the nature field, so both fields of the conflicting pair receive
                // an inconformidade.
                _inconformidades.Add(new RegraInvalida("", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosConfiguradorCopia>(x => x.CodEmpresasPedidoOrigem)));
                _inconformidades.Add(new RegraInvalida(string.Format("Configuração já cadastrada para essa natureza e empresa."), ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosConfiguradorCopia>(x => x.CodNaturezaOperacaoPedidoOrigem)));
            }
        }
        #endregion
    }
}
