/*
 * Entity Framework entity for a formulation that belongs either to a product or to a user, with
 * its validation and audit logic. The public Validar overload stores the validation kind, context
 * and copy flag in fields before calling the base Validar(), because the include, update and
 * delete hooks read those fields. Include and update first normalise ownership and keep at most
 * one default formulation per owner, then record rule violations in _inconformidades. Deletion is
 * refused for formulations used by orders or productions, and it removes the components. After
 * validation, an audit entry is written only for product-owned formulations.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Linq;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Componentes;
using Jalritor.Util.UI;
using AtualizacaoDataBase.Enumerados;
using Jalritor.Util;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public class TAB_ProdutosFormulacoes : EntidadeRN, IEntidade
	{
		/// <summary>
		/// When true, AjustaCampos leaves the default flag and the other formulations untouched.
		/// </summary>
		private bool _copiandoFormulacao;

	    public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, bool copiandoFormulacao = false)
		{
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			_copiandoFormulacao = copiandoFormulacao;

			Validar();

            // User-owned formulations (CodProdutos null after AjustaCampos) are never audited. The
            // entry is written without checking _inconformidades.
            if (CodProdutos > 0)
            {
                new Auditoria(_db).Gravar(
                    auditoriaAcao,
                    this.RetornaMensagemAuditoria(),
                    "ProdutosFormulacoes",
                    this.Cod.ToString(),
                    string.Empty,
                    false);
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
			if (TAB_PedidosItens.Count > 0)
				_inconformidades.Add(
					new RegraInvalida(
						"Não é possível excluir a formulação, pois a mesma foi utilizada em um pedido.",
						ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFormulacoes>(x => x.Cod)));

			if (TAB_Producoes.Count > 0)
				_inconformidades.Add(
					new RegraInvalida(
						"Não é possível excluir a formulação, pois a mesma foi utilizada em uma produção.",
						ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFormulacoes>(x => x.Cod)));

			if (TAB_ProducoesSementes.Count > 0)
				_inconformidades.Add(
					new RegraInvalida(
						"Não é possível excluir a formulação, pois a mesma foi utilizada em uma produção de semente.",
						ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFormulacoes>(x => x.Cod)));

			// The default formulation can be deleted only when it is the sole formulation of its
			// product. For example, with formulations 3 and 4 on product 5, deleting the default 3
			// is refused.
			if (Padrao && _db.TAB_ProdutosFormulacoes.Where(x => x.CodProdutos != null & x.CodProdutos == CodProdutos).Count() > 1)
				_inconformidades.Add(
					new RegraInvalida(
						"Não é possível excluir a formulação definida como padrão.",
						ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFormulacoes>(x => x.Padrao)));
			else if (TAB_ProdutosFormulacoesComponentes.Count() > 0)
			{
				var excluirFormulacoesComponentes = new ExcluirFormulacoesComponentes(_db);
				// Iterates a snapshot list rather than the live navigation collection, so
				// deletions made by Excluir cannot disturb the enumeration.
				List<TAB_ProdutosFormulacoesComponentes> TAB_ProdutosFormulacoesComponentes = this.TAB_ProdutosFormulacoesComponentes.ToList();
				foreach (TAB_ProdutosFormulacoesComponentes formulacaoComponente in TAB_ProdutosFormulacoesComponentes)
					excluirFormulacoesComponentes.Excluir(formulacaoComponente.Cod, false, true);
			}
			
		}

		private void AjustaCampos()
		{
			// Ownership is exclusive and the product wins. For example, CodProdutos 0 with
			// CodUsuarios 7 becomes CodProdutos null, owned by user 7, while CodProdutos 5 clears
			// CodUsuarios.
			if (CodProdutos > 0)
				CodUsuarios = null;
			else
				CodProdutos = null;

			if (!_copiandoFormulacao)
			{
                    // Other default formulations of the same owner, excluding this record itself
                    // when it is being updated.
                    List<TAB_ProdutosFormulacoes> formulacoes = _db.TAB_ProdutosFormulacoes.Where(
			        f => (CodProdutos > 0 ? f.CodProdutos == CodProdutos : f.CodUsuarios == CodUsuarios && f.CodProdutos == null) && f.Padrao == true && f.Cod != Cod).ToList();

                if (Padrao)
				{
					foreach (TAB_ProdutosFormulacoes formulacao in formulacoes)
					{
						// Demotes the previous defaults in the same context so they are saved
						// together with this record.
						formulacao.Padrao = false;
						_db.Entry(formulacao).State = EntityState.Modified;
					}

					Padrao = true;
				}
				else if (formulacoes.Count() == 0)
					Padrao = true;
			}
		}

        private void ValidarCampos()
        {
            List<TAB_ProdutosFormulacoes> formulacoesProdutos = (_db.TAB_ProdutosFormulacoes.Where(f => (CodProdutos > 0 ? f.CodProdutos == CodProdutos : f.CodUsuarios == CodUsuarios && f.CodProdutos == null) && f.Cod != Cod)).ToList();

            // With the Production PCP plan active, an owner may not have another default
            // formulation besides this one.
            if( formulacoesProdutos.Where(x => x.Padrao).Count() > 0 && 
                _db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.ProducaoPCP))
                _inconformidades.Add(
                    new RegraInvalida(
                        "Quando utilizado o módulo de Produção PCP, não é possível cadastrar mais de uma formulação por produto.",
                        ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFormulacoes>(x => x.Cod)));

            // Runs after AjustaCampos, so a missing product and a missing user both end up here.
            if (CodProdutos.GetValueOrDefault() <= 0 && CodUsuarios.GetValueOrDefault() <= 0)
                _inconformidades.Add(
                    new RegraInvalida(
                        "Produto da formulação não informado.",
                        ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFormulacoes>(x => x.CodProdutos)));

			if(string.IsNullOrWhiteSpace(Descricao))
				_inconformidades.Add(
                    new RegraInvalida(
                        "Descrição da formulação não informada.",
                        ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFormulacoes>(x => x.Descricao)));

			// This is an exact, case-sensitive comparison done in memory over the owner's other
			// formulations.
			if(formulacoesProdutos.Where(x => x.Descricao == Descricao).Count() > 0)
				_inconformidades.Add(
                    new RegraInvalida(
                        "Formulação já cadastrada com essa descrição.",
                        ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFormulacoes>(x => x.Descricao)));
        }

        private string RetornaMensagemAuditoria()
        {
            var acaoGravarAuditoria = ObterAcaoAuditoria();
            // Yields null when the product is not found, which prints as an empty name.
            var produto = _db.TAB_Produtos.FirstOrDefault(f => f.Cod == CodProdutos)?.Descricao;
            // Existing records show the code, for example "Gravou formulação do produto.
            // Formulação [12 - Base], Produto [5 - Feed]".
            if (Cod > 0)
            {
                return $"{acaoGravarAuditoria} formulação do produto. " +
                       $"Formulação [{$"{Cod} - {Descricao}"}], " +
                       $"Produto [{(CodProdutos.HasValue ? $"{CodProdutos} - {produto}" : "0")}]";
            }

            return $"{acaoGravarAuditoria} formulação do produto. " +
			       $"Formulação [{Descricao ?? ""}], " +
			       $"Produto [{(CodProdutos.HasValue ? $"{CodProdutos} - {produto}" : "0")}]";
		}

        private string ObterAcaoAuditoria()
        {
            switch (auditoriaAcao)
            {
                case Auditoria.Acao.Excluiu: return "Excluiu";
                case Auditoria.Acao.Incluiu: return "Incluiu";
                // Any action other than delete or include is reported as "Gravou".
                default: return "Gravou";
            }
        }

		public TAB_ProdutosFormulacoes()
		{
			// Starting with empty collections means the Count checks in ValidarAoExcluir work on
			// new, unloaded instances.
			this.TAB_ProdutosFormulacoesComponentes = new HashSet<TAB_ProdutosFormulacoesComponentes>();
			this.TAB_PedidosItens = new HashSet<TAB_PedidosItens>();
			this.TAB_Producoes = new HashSet<TAB_Producoes>();
			this.TAB_ProducoesSementes = new HashSet<TAB_ProducoesSementes>();
		}

		[DatabaseGenerated(DatabaseGeneratedOption.Identity)]
		public int Cod { get; set; }
		public int? CodProdutos { get; set; }
		public int? CodUsuarios { get; set; }
		public string Descricao { get; set; }
		public string Observacao { get; set; }
		/// <summary>
		/// Marks the owner's default formulation. AjustaCampos keeps at most one per owner.
		/// </summary>
		public bool Padrao { get; set; }

		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_ProdutosFormulacoesComponentes> TAB_ProdutosFormulacoesComponentes { get; set; }
		public virtual ICollection<TAB_PedidosItens> TAB_PedidosItens { get; set; }
		public virtual ICollection<TAB_Producoes> TAB_Producoes { get; set; }
		public virtual ICollection<TAB_ProducoesSementes> TAB_ProducoesSementes { get; set; }
	}
}
