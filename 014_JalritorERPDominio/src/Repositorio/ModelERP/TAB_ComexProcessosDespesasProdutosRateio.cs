/*
 * Records how a Comex process expense is apportioned to one product of that process, referencing
 * the process, the expense and the process product by code. Validar stores the validation type and
 * database context, runs the inherited Validar(), and then writes an audit entry through Auditoria
 * whatever the operation. Insert and update call empty adjustment and check helpers, and delete
 * calls an empty cleanup helper, so this class itself records no inconformity.
 */
using Evvavex.Serialization;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ComexProcessosDespesasProdutosRateio : EntidadeRN, IEntidade
    {

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
            // Runs after Validar() without looking at _inconformidades here. The verb is "Excluiu"
            // only when auditoriaAcao is Excluiu, otherwise "Gravou". For example, process 12,
            // expense 3 and product 40 give "Gravou Comex Processos Despesas Produtos Rateio.
            // [Processo: 12, Despesa 3, Produto: 40]", keyed by Cod as text.
            new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Comex Processos Despesas Produtos Rateio. [Processo: {CodComexProcessos}, Despesa {CodComexDespesas}, Produto: {CodComexProcessosProdutos}]", "ComexProcessosDespesasProdutosRateio", Cod.ToString(), string.Empty, false);
        }

        #region Métodos Overrides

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
            RemoveRegistrosEstrangeiros();
        }

        #endregion

        #region Cod

        /// <summary>
        /// The database assigns this value on insert.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        #endregion Cod

        #region CodComexProcessos

        public int CodComexProcessos { get; set; }

        #endregion CodComexProcessos

        #region CodComexDespesas

        public int CodComexDespesas { get; set; }

        #endregion CodComexDespesas

        #region CodComexProcessosProdutos

        public int CodComexProcessosProdutos { get; set; }

        #endregion CodComexProcessosProdutos

        #region TAB_ComexProcessos

        public virtual TAB_ComexProcessos TAB_ComexProcessos { get; set; }

        #endregion TAB_ComexProcessos

        #region TAB_ComexProcessosFinanceiroDespesas

        public virtual TAB_ComexProcessosFinanceiroDespesas TAB_ComexProcessosFinanceiroDespesas { get; set; }

        #endregion TAB_ComexProcessosFinanceiroDespesas

        #region TAB_ComexProcessosProdutos

        public virtual TAB_ComexProcessosProdutos TAB_ComexProcessosProdutos { get; set; }

        #endregion TAB_ComexProcessosProdutos

        #region Validações


        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
        }

        private void RemoveRegistrosEstrangeiros()
        {

        }

        #endregion Validações
    }
}
