/*
 * Holds one price update rule together with the sets of categories, companies, products, groups,
 * brands, price types and similarity groups it applies to. Validar(tipo, db) stores the type and
 * the context, runs the inherited validation and then audits the rule by its Cod. Insert and
 * update clear fields that the chosen base origin or the general configuration make irrelevant.
 * Delete first marks every child row for removal through the same context, so the children go
 * along with the rule.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Linq;
    using Jalritor.Util;
    using Evvavex.Util;
    using Jalritor.Util.UI;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Evvavex.RegrasPromocoes;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos;

    public class TAB_ProdutosPrecosRegras : EntidadeRN, IEntidade
    {
        /// <summary>
        /// All seven child collections start as empty sets, so code that adds to them on a new rule
        /// never meets null.
        /// </summary>
        public TAB_ProdutosPrecosRegras()
        {
            this.TAB_ProdutosPrecosRegrasCategorias = new HashSet<TAB_ProdutosPrecosRegrasCategorias>();
            this.TAB_ProdutosPrecosRegrasEmpresas = new HashSet<TAB_ProdutosPrecosRegrasEmpresas>();
            this.TAB_ProdutosPrecosRegrasProdutos = new HashSet<TAB_ProdutosPrecosRegrasProdutos>();
            this.TAB_ProdutosPrecosRegrasProdutosGrupos = new HashSet<TAB_ProdutosPrecosRegrasProdutosGrupos>();
            this.TAB_ProdutosPrecosRegrasProdutosMarcas = new HashSet<TAB_ProdutosPrecosRegrasProdutosMarcas>();
            this.TAB_ProdutosPrecosRegrasProdutosPrecosTipos = new HashSet<TAB_ProdutosPrecosRegrasProdutosPrecosTipos>();
            this.TAB_ProdutosPrecosRegrasGrupoSimilaridade = new HashSet<TAB_ProdutosPrecosRegrasGrupoSimilaridade>();
        }

        /// <summary>
        /// The value comes from the database identity column, not from the caller.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodTiposEstoque { get; set; }
        /// <summary>
        /// Nullable. It is kept only when ValorBaseOrigem is TabelaPreco; AjustarCampos clears it
        /// otherwise.
        /// </summary>
        public int? CodProdutosPrecosTipos { get; set; }
        /// <summary>
        /// Non-nullable and never adjusted here, unlike CodProdutosPrecosTipos.
        /// </summary>
        public int CodProdutosPrecosTiposAtualizar { get; set; }
        public TipoValorBaseOrigem ValorBaseOrigem { get; set; }
        /// <summary>
        /// AjustarCampos sets this and the other percentages, except PercentualMargem, to 0 when
        /// the configuration does not enable price composition.
        /// </summary>
        public decimal? PercentualICMS { get; set; }
        public decimal? PercentualComissao { get; set; }
        public decimal? PercentualDespesasAdministrativas { get; set; }
        public decimal? PercentualFrete { get; set; }
        public decimal? PercentualPisCofins { get; set; }
        public decimal? PercentualMargem { get; set; }
        public bool AtualizarPrecoComBaseComponentesProduto { get; set; }

        public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }
        public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTiposAtualizar { get; set; }
        public virtual ICollection<TAB_ProdutosPrecosRegrasCategorias> TAB_ProdutosPrecosRegrasCategorias { get; set; }
        public virtual ICollection<TAB_ProdutosPrecosRegrasEmpresas> TAB_ProdutosPrecosRegrasEmpresas { get; set; }
        public virtual ICollection<TAB_ProdutosPrecosRegrasProdutos> TAB_ProdutosPrecosRegrasProdutos { get; set; }
        public virtual ICollection<TAB_ProdutosPrecosRegrasProdutosGrupos> TAB_ProdutosPrecosRegrasProdutosGrupos { get; set; }
        public virtual ICollection<TAB_ProdutosPrecosRegrasProdutosMarcas> TAB_ProdutosPrecosRegrasProdutosMarcas { get; set; }
        public virtual ICollection<TAB_ProdutosPrecosRegrasProdutosPrecosTipos> TAB_ProdutosPrecosRegrasProdutosPrecosTipos { get; set; }
        public virtual ICollection<TAB_ProdutosPrecosRegrasGrupoSimilaridade> TAB_ProdutosPrecosRegrasGrupoSimilaridade { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();

            // Written after Validar(), and the message shows only Cod. For example, rule 7 with
            // any action other than Excluiu logs "Gravou regra de atualização de preço. [7]".
            new Auditoria(_db).Gravar(auditoriaAcao,
                String.Format("{0} regra de atualização de preço. [{1}]",
                auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                Cod),
                "ProdutosPrecosRegras", Cod.ToString(), string.Empty);
        }

        #region Validar

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        /// <summary>
        /// Applies the same adjustment as insert. ValidarRegistroDuplicado and ValidarCampos have
        /// empty bodies, so their presence or order here changes nothing.
        /// </summary>
        protected override void ValidarAoAtualizar()
        {
            ValidarRegistroDuplicado();
            AjustarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
            // Child rows are marked for removal before the rule itself is deleted; nothing is
            // saved at this point.
            RemoveRegistrosEstrangeiros();
        }

        private void ValidarCampos()
        {

        }

        private void AjustarCampos()
        {
            // Expects at least one TAB_ConfiguradorGeral row. Only the first one returned is read,
            // on every insert and update.
            var config = _db.TAB_ConfiguradorGeral.FirstOrDefault();

            // Example: with an origin other than TabelaPreco, a previously chosen price type 3
            // becomes null, so no stale source table stays on the rule.
            if (ValorBaseOrigem != TipoValorBaseOrigem.TabelaPreco)
                CodProdutosPrecosTipos = default(int?);

            // Bool() converts the configuration flag. When it is off, the composition percentages
            // become 0 rather than null, while PercentualMargem is left as is.
            if (!config.UtilizarComposicaoPrecoVenda.Bool())
            {
                PercentualComissao = default(decimal);
                PercentualDespesasAdministrativas = default(decimal);
                PercentualFrete = default(decimal);
                PercentualICMS = default(decimal);
                PercentualPisCofins = default(decimal);
            }
        }

        private void ValidarRegistroDuplicado()
        {
        }

        private void RemoveRegistrosEstrangeiros()
        {
            // Each collection is checked for null before use. Every non-null set goes to its
            // DbSet's RemoveRange, which marks those entities as deleted in the current context.
            if (TAB_ProdutosPrecosRegrasCategorias != null)
                _db.TAB_ProdutosPrecosRegrasCategorias.RemoveRange(TAB_ProdutosPrecosRegrasCategorias);
            if (TAB_ProdutosPrecosRegrasEmpresas != null)
                _db.TAB_ProdutosPrecosRegrasEmpresas.RemoveRange(TAB_ProdutosPrecosRegrasEmpresas);
            if (TAB_ProdutosPrecosRegrasProdutos != null)
                _db.TAB_ProdutosPrecosRegrasProdutos.RemoveRange(TAB_ProdutosPrecosRegrasProdutos);
            if (TAB_ProdutosPrecosRegrasProdutosGrupos != null)
                _db.TAB_ProdutosPrecosRegrasProdutosGrupos.RemoveRange(TAB_ProdutosPrecosRegrasProdutosGrupos);
            if (TAB_ProdutosPrecosRegrasProdutosMarcas != null)
                _db.TAB_ProdutosPrecosRegrasProdutosMarcas.RemoveRange(TAB_ProdutosPrecosRegrasProdutosMarcas);
            if (TAB_ProdutosPrecosRegrasProdutosPrecosTipos != null)
                _db.TAB_ProdutosPrecosRegrasProdutosPrecosTipos.RemoveRange(TAB_ProdutosPrecosRegrasProdutosPrecosTipos);
            if (TAB_ProdutosPrecosRegrasGrupoSimilaridade != null)
                _db.TAB_ProdutosPrecosRegrasGrupoSimilaridade.RemoveRange(TAB_ProdutosPrecosRegrasGrupoSimilaridade);
        }
        #endregion
    }
}
