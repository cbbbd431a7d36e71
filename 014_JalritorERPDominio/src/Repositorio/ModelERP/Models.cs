/*
 * Models a formulation's component rows and the links between product images and e-commerce
 * entries. Each Validar overload stores the validation type and database context in the inherited
 * fields, then calls the inherited Validar(); the overrides below read those fields. For a
 * component, include and update copy the product and user from the owning formulation and run
 * field checks that append to _inconformidades. Ordem is kept as a sequence per formulation: a new
 * row is appended at the end, and rows above a deleted one move down by one.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    //
    // Dominio.ModelERP.TAB_ProdutosFormulacoesComponentes
    //
    public class TAB_ProdutosFormulacoesComponentes : EntidadeRN, Jalritor.Util.UI.IEntidade
    {
        public TAB_ProdutosFormulacoesComponentes()
        {
            // Starts the collection empty so a new instance never has a null
            // TAB_ProcessosComponentes.
            this.TAB_ProcessosComponentes = new HashSet<TAB_ProcessosComponentes>();
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodComponentes { get; set; }
        public Nullable<int> CodProdutos { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public int CodProdutosFormulacoes { get; set; }
        public decimal Quantidade { get; set; }
        public decimal PercentualPerda { get; set; }
        public bool CalcularQuantidadePorUnidade { get; set; }
        public bool ArredondarQuantidade { get; set; }
        /// <summary>
        /// Position of the component inside its formulation. AjustarOrdem assigns it on include and
        /// shifts it on exclude.
        /// </summary>
        public Nullable<int> Ordem { get; set; }

        public virtual TAB_Produtos TAB_Produtos { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual TAB_Produtos TAB_Produtos_Componentes { get; set; }
        public virtual TAB_ProdutosFormulacoes TAB_ProdutosFormulacoes { get; set; }
        public virtual ICollection<TAB_ProcessosComponentes> TAB_ProcessosComponentes { get; set; }

        /// <summary>
        /// Set on every call to the first Validar overload, defaulting to true. Only the exclude
        /// path reads it, to decide whether the rows that follow are renumbered.
        /// </summary>
        private bool _ajustarOrdem;

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, bool ajustarOrdem = true)
        {
            // These fields must be set before Validar() runs, because AjustarOrdem, AjustaCampos
            // and ValidarCampos query _db and branch on _tipoDeValidacao.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            _ajustarOrdem = ajustarOrdem;

            Validar();
            // A null CodProdutos compares as false, so no audit entry is written. On include and
            // update, AjustaCampos has just copied CodProdutos from the formulation.
            if (CodProdutos > 0)
            {
                Auditoria log = new Auditoria(_db);
                log.Gravar(this.auditoriaAcao, RetornaMensagemAuditoria(), "ProdutosFormulacoesComponentes", this.Cod.ToString(), string.Empty, false);
            }
        }

        protected override void ValidarAoIncluir()
        {
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
           
        }

        protected override void ValidarAoExcluir()
        {
            // Renumbering runs before the related process-component rows are queued for removal.
            // This type does not remove the component row itself.
            if (_ajustarOrdem)
                AjustarOrdem();

            // Removes every TAB_ProcessosComponentes row whose CodProdutosComponentes points at
            // this component, so none is left referring to it.
            _db.TAB_ProcessosComponentes.RemoveRange(_db.TAB_ProcessosComponentes.Where(x => x.CodProdutosComponentes == this.Cod));
        }

        /// <summary>
        /// AjustarOrdem runs first. Its include branch depends only on CodProdutosFormulacoes, so
        /// it does not need the product code copied below.
        /// </summary>
        private void AjustaCampos()
        {
            // Ajusta campo de ordem
            AjustarOrdem();

            // Ajusta produto e usuario da formulação
            TAB_ProdutosFormulacoes formulacao = _db.TAB_ProdutosFormulacoes.Where(f => f.Cod == this.CodProdutosFormulacoes).FirstOrDefault();

            // The database row takes precedence. The navigation property is used only when no
            // stored formulation has this code. If neither is available, CodProdutos and
            // CodUsuarios keep their current values.
            if (formulacao != null)
            {
                CodProdutos = formulacao.CodProdutos;
                CodUsuarios = formulacao.CodUsuarios;
            }
            else if (this.TAB_ProdutosFormulacoes != null)
            {
                CodProdutos = this.TAB_ProdutosFormulacoes.CodProdutos;
                CodUsuarios = this.TAB_ProdutosFormulacoes.CodUsuarios;
            }
        }

        /// <summary>
        /// Each failed check adds a RegraInvalida tagged with the property name, and the checks
        /// that follow still run, so one call can report several problems. A quantity of 0 passes;
        /// only negative values fail.
        /// </summary>
        private void ValidarCampos()
        {
            // Valida campo: Componente
            if (CodComponentes <= 0)
                _inconformidades.Add(new RegraInvalida("Componente da formulação não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFormulacoesComponentes>(x => x.CodComponentes)));

            // Valida campo: Quantidade
            if (this.Quantidade < 0)
                _inconformidades.Add(new RegraInvalida("Quantidade não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFormulacoesComponentes>(x => x.Quantidade)));

            // Valida campo: Identificador
            var identificadorJaExiste = _db.TAB_ProdutosFormulacoesComponentes.Where(f => f.CodProdutosFormulacoes == CodProdutosFormulacoes && f.CodComponentes == CodComponentes && f.Cod != Cod).Select(f => f.Cod).Count() > 0;
            // The filter f.Cod != Cod keeps an updated row from matching itself. Only another row
            // with the same formulation and component counts as a duplicate.
            if (identificadorJaExiste)
                _inconformidades.Add(new RegraInvalida($"Componente já cadastrado para esta formulação.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFormulacoesComponentes>(x => x.CodComponentes)));

            // Valida campo: Formulação
            int? CodProdutosFormulaca = _db.TAB_ProdutosFormulacoes.Where(f => f.Cod == CodProdutosFormulacoes).Select(f => f.CodProdutos).FirstOrDefault();
            // A missing formulation, or one without a product, becomes 0. In that case a
            // CodComponentes of 0 also triggers this message, in addition to "not informed".
            if ((CodProdutosFormulaca ?? 0) == CodComponentes)
            {
                _inconformidades.Add(new RegraInvalida($"O produto não pode ser componente dele mesmo.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFormulacoesComponentes>(x => x.CodComponentes)));
            }

            // Valida venda fracionada.
            if (Math.Floor(Quantidade) != Quantidade)
            {
                // Runs only when Quantidade has a fractional part: 2.5 floors to 2, which differs
                // from 2.5, so it is queried, while 3.0 skips the query.
                var permiteVendaFracionada = (int?)_db.TAB_Produtos.Where(p => p.Cod == CodComponentes).Select(p => p.PermiteVendaFracionada).FirstOrDefault();
                if (permiteVendaFracionada == 0)
                {
                    _inconformidades.Add(new RegraInvalida($"Não é permitida a venda fracionada do produto código[\"<a href='CD_Produtos.aspx?Cod=" + CodProdutos + "' target='_blank'> " + CodProdutos + " </a>\"].", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFormulacoesComponentes>(x => x.CodComponentes)));
                }
            }
        }

        private void AjustarOrdem()
        {
            if (_tipoDeValidacao == TipoDeValidacao.Incluir)
            {
                // Takes the largest Ordem in the same formulation, counting null as 0, and adds 1.
                // For existing orders 1, 2 and null the result is 3. DefaultIfEmpty gives 0 for an
                // empty formulation, so the first component gets 1. For any other validation type,
                // Ordem is left unchanged.
                Ordem = (_db.TAB_ProdutosFormulacoesComponentes.Where(x => x.CodProdutosFormulacoes == this.CodProdutosFormulacoes).Select(x => x.Ordem ?? 0).DefaultIfEmpty().Max()) + 1;
            }
            else if (_tipoDeValidacao == TipoDeValidacao.Excluir)
            {
                // Selects siblings in the same formulation and product that come after this row.
                // Deleting order 2 from 1, 2, 3, 4 turns 3 into 2 and 4 into 3. If this row's
                // Ordem is null, nothing matches and no row shifts.
                List<TAB_ProdutosFormulacoesComponentes> registros = _db.TAB_ProdutosFormulacoesComponentes.Where(x => x.CodProdutosFormulacoes == this.CodProdutosFormulacoes && x.CodProdutos == this.CodProdutos && x.Ordem > this.Ordem).ToList();
                foreach (var registro in registros)
                {
                    // Diminui 1 da ordem.
                    registro.Ordem = registro.Ordem - 1;

                    // Marca como alterado.
                    _db.Entry(registro).Property(x => x.Ordem).IsModified = true;
                }
            }
        }

        private string RetornaMensagemAuditoria()
        {
            string formAcao = ObterAcaoAuditoria();
            string descricaoProdutoFormulacao = _db.TAB_ProdutosFormulacoes.Where(form => form.Cod == CodProdutosFormulacoes).Select(form => form.Descricao).FirstOrDefault();
            // Combines the formulation code and its description, for example "5 - Base".
            string formDescricaoProdutoFormulacao = $"{CodProdutosFormulacoes} - {descricaoProdutoFormulacao}" ?? CodProdutosFormulacoes.ToString();

            // If no product has the component's code, the code itself stands in for the
            // description, giving for example "12 - 12".
            string formDescricaoComponente = $"{CodComponentes} - { _db.TAB_Produtos.FirstOrDefault(f => f.Cod == CodComponentes)?.Descricao ?? CodComponentes.ToString()}";

            return $"{formAcao}  componente da Formulação. Componente [{formDescricaoComponente}],  Formulação [{formDescricaoProdutoFormulacao}]";
        }

        private string ObterAcaoAuditoria()
        {
            // Only Incluiu and Excluiu have their own wording. Every other action is written as
            // "Gravou".
            switch (auditoriaAcao)
            {
                case Auditoria.Acao.Incluiu: return "Incluiu";
                case Auditoria.Acao.Excluiu: return "Excluiu";
                default: return "Gravou";
            }
        }
    }

    // Dominio.ModelERP.TAB_ProdutosImagensECommerce
    public class TAB_ProdutosImagensECommerce : EntidadeRN, Jalritor.Util.UI.IEntidade
    {
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodProdutosImagens { get; set; }
        public int CodECommerce { get; set; }

        // Relacionamento
        public virtual TAB_ProdutosImagens TAB_ProdutosImagens { get; set; }
        public virtual TAB_ECommerce TAB_ECommerce { get; set; }

        /// <summary>
        /// Sets the same inherited fields as the component entity, then runs the inherited
        /// validation.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // Inicializa as variaves de validação.
            _db = db;
            _tipoDeValidacao = tipoDeValidacao;

            // Executa as validações.
            Validar();
        }

        /// <summary>
        /// Include and update share the same three steps: adjust the fields, validate them, and
        /// check for duplicates. Cancel and exclude do nothing for this entity.
        /// </summary>
        protected override void ValidarAoAtualizar()
        {
            // Ajusta os dados.
            AjustarCampos();

            // Valida os campos informados.
            ValidarCampos();

            // Valida duplicidade de registros.
            ValidarRegistrosDuplicados();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        protected override void ValidarAoIncluir()
        {
            // Ajusta os dados.
            AjustarCampos();

            // Valida os campos informados.
            ValidarCampos();

            // Valida duplicidade de registros.
            ValidarRegistrosDuplicados();
        }

        private void ValidarCampos()
        {
        }

        private void ValidarRegistrosDuplicados()
        {
        }

        private void AjustarCampos()
        {
        }
    }
}
