/*
 * Finds which active users may approve a remote release password of a given kind for a given
 * company. One database query joins users to their permission rows and then gets two filters: one
 * on the permission flag that matches the release kind, and one on the company. For the
 * minimum-price kinds, a second pass runs in memory and checks each user's maximum discount
 * against the products being released. The result is the distinct list of user codes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Data.Entity;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.SenhasLiberacao;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario
{
	public partial class Permissao
	{
		public List<int> RetornaUsuariosComPermissaoSenhaLiberacao(SenhaLiberacao.TipoLiberacaoSenha tipoLiberacaoSenha, int codEmpresas, List<SenhasLiberacao.Entidades.ProdutoLiberacao> produtosLiberacao)
		{
			// Only active users whose permission row allows remote release are read. Null
			// permission flags become 0, so the later == 1 tests treat them as not granted. Each
			// row also carries the companies linked to its permission row.
			var query = from g in _db.TAB_Usuarios
						join p in _db.TAB_UsuariosPermissoes on g.Cod equals p.CodUsuarios
						where g.Ativo == true && p.PermiteRealizarLiberacaoRemota == true
						select new MV_PermissaoUsuarioSenhaLiberacao
						{
							Cod = g.Cod,
							PermiteCadastrarSenhaLiberacaoBaixaTitulos = p.PermiteCadastrarSenhaLiberacaoBaixaTitulos ?? 0,
							PermiteCadastrarSenhaLiberacaoCancExcluDocumentos = p.PermiteCadastrarSenhaLiberacaoCancExcluDocumentos ?? 0,
							PermiteCadastrarSenhaLiberacaoClientesDevedores = p.PermiteCadastrarSenhaLiberacaoClientesDevedores ?? 0,
							PermiteCadastrarSenhaLiberacaoExclItensOS = p.PermiteCadastrarSenhaLiberacaoExclItensOS ?? 0,
							PermiteCadastrarSenhaLiberacaoLimiteCredito = p.PermiteCadastrarSenhaLiberacaoLimiteCredito ?? 0,
							PermiteCadastrarSenhaLiberacaoNFNaturezaBloqueada = p.PermiteCadastrarSenhaLiberacaoNFNaturezaBloqueada ?? 0,
							PermiteCadastrarSenhaLiberacaoPrecoMinimo = p.PermiteCadastrarSenhaLiberacaoPrecoMinimo ?? 0,
							PercentualDescontoMaximoSenhaLiberacao = g.PercentualDescontoMaximoSenhaLiberacao ?? 0,
							CodEmpresas = _db.TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas.Where(upe => upe.CodUsuariosPermissoes == p.Cod).Select(upe => upe.CodEmpresas).ToList()
						};

			// Starting from True lets each case add its flag with And. A release kind not listed
			// in the switch adds no flag test, so only the company filter applies to it.
			var predicate = PredicateBuilder.True<MV_PermissaoUsuarioSenhaLiberacao>();
			bool tipoSenhaDescMaximo = false;

			switch (tipoLiberacaoSenha)
			{
				case SenhaLiberacao.TipoLiberacaoSenha.PrecoMinimoNF:
				case SenhaLiberacao.TipoLiberacaoSenha.PrecoMinimoPedidos:
				case SenhaLiberacao.TipoLiberacaoSenha.PrecoMinimoPreVenda:
				case SenhaLiberacao.TipoLiberacaoSenha.PrecoMinimoOrdemServico:
					predicate = predicate.And(x => x.PermiteCadastrarSenhaLiberacaoPrecoMinimo == 1);
					// Only the minimum-price kinds set this flag, which later triggers the
					// discount check against produtosLiberacao.
					tipoSenhaDescMaximo = true; 
					break;

				case SenhaLiberacao.TipoLiberacaoSenha.ClientesDevedoresNF:
				case SenhaLiberacao.TipoLiberacaoSenha.ClientesDevedoresPedidos:
				case SenhaLiberacao.TipoLiberacaoSenha.ClientesDevedoresPreVenda:
				case SenhaLiberacao.TipoLiberacaoSenha.ClientesDevedoresOrdemServico:
					predicate = predicate.And(x => x.PermiteCadastrarSenhaLiberacaoClientesDevedores == 1);
					break;

				case SenhaLiberacao.TipoLiberacaoSenha.LimiteCreditoNF:
				case SenhaLiberacao.TipoLiberacaoSenha.LimiteCreditoPedidos:
				case SenhaLiberacao.TipoLiberacaoSenha.LimiteCreditoPreVenda:
				case SenhaLiberacao.TipoLiberacaoSenha.LimiteCreditoOrdemSerico:
					predicate = predicate.And(x => x.PermiteCadastrarSenhaLiberacaoLimiteCredito == 1);
					break;

				case SenhaLiberacao.TipoLiberacaoSenha.BaixaTituloComDesconto:
					predicate = predicate.And(x => x.PermiteCadastrarSenhaLiberacaoBaixaTitulos == 1);
					break;

				case SenhaLiberacao.TipoLiberacaoSenha.CancelamentoDocumentoNF:
				case SenhaLiberacao.TipoLiberacaoSenha.CancelamentoDocumentoCTe:
				case SenhaLiberacao.TipoLiberacaoSenha.CancelamentoDocumentoMDFe:
				case SenhaLiberacao.TipoLiberacaoSenha.CancelamentoDocumentoPedidos:
				case SenhaLiberacao.TipoLiberacaoSenha.CancelamentoDocumentoPreVenda:
				case SenhaLiberacao.TipoLiberacaoSenha.CancelamentoDocumentoOrdemServico:
					predicate = predicate.And(x => x.PermiteCadastrarSenhaLiberacaoCancExcluDocumentos == 1);
					break;

				case SenhaLiberacao.TipoLiberacaoSenha.LiberacaoNaturezaNF:
					predicate = predicate.And(x => x.PermiteCadastrarSenhaLiberacaoNFNaturezaBloqueada == 1);
					break;

				case SenhaLiberacao.TipoLiberacaoSenha.ExclusaoProdutosOrdemServico:
					predicate = predicate.And(x => x.PermiteCadastrarSenhaLiberacaoExclItensOS == 1);
					break;
			}

			// An empty company list means the permission covers every company. A user linked to
			// companies 1 and 3 is dropped when codEmpresas is 2.
			predicate = predicate.And(x => x.CodEmpresas.Count == 0 || x.CodEmpresas.Contains(codEmpresas));

			// AsExpandable lets LinqKit expand the combined predicate so the query provider can
			// use it, and ToList runs the query here.
			List<MV_PermissaoUsuarioSenhaLiberacao> lstUsuarios = query.AsExpandable().Where(predicate).ToList();

			// The discount check runs on the rows already loaded and keeps only users whose
			// validation result has Valido set to true.
			if (tipoSenhaDescMaximo)
				lstUsuarios = lstUsuarios.Where(x => SenhasLiberacao.SenhasLiberacao.ValidarPercentualDescontoMaximoSenhaLiberacao(x.PercentualDescontoMaximoSenhaLiberacao, produtosLiberacao).Valido).ToList();

			// The join yields one row per permission row, so a user with several permission rows
			// could appear more than once. Distinct keeps each code only once.
			return lstUsuarios.Select(x => x.Cod).Distinct().ToList();
		}
	}
}
