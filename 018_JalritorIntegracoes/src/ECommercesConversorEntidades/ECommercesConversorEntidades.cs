/*
 * Converts data between the ERP e-commerce model and the delivery integration model, in both
 * directions, for configuration, products, product searches and orders. asECommerce has to be
 * called first. It stores the configuration and the delivery platform type in fields that the
 * other methods read, and it returns the same instance so calls can be chained. Products go out
 * through RetornaProdutoDelivery and come back through RetornaProduto. On the way back, variants
 * are matched to delivery complements by ChaveConversaoEntidades, and the promotional price is
 * rebuilt from a discount percentage. RetornaPedido assembles orders that arrive from the delivery
 * side, using helper methods whose results depend on the platform type.
 */
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommercesConversorEntidades.Entidades;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Integracoes.ECommercesConversorEntidades
{
	internal class ECommercesConversorEntidades
	{
		#region "Declarações"
		/// <summary>
		/// Set only by asECommerce, always to _ERP360, and copied into each delivery configuration.
		/// </summary>
		private Enumerados.SistemaIntegracao _sistemaIntegracao;
		/// <summary>
		/// Platform type chosen in asECommerce. The switches in TratarDadosPedidoDelivery and
		/// RetornaCodigoProdutoIntegracao branch on it, and only AnotaMeuPedido gets
		/// platform-specific handling.
		/// </summary>
		private ECommercesDelivery.Entidades.TipoECommerce _tipoECommerceDelivery;
		private ECommerces.Entidades.ECommerceConfiguracao _eCommerceConfiguracao;

		#endregion

		#region "MétodosExternos"
		/// <summary>
		/// Sets all three fields and returns this instance, so a caller can write
		/// asECommerce(config, tipo).RetornaPedido(pedido). Each call overwrites the earlier state,
		/// so one instance holds one configuration at a time.
		/// </summary>
		internal ECommercesConversorEntidades asECommerce(ECommerces.Entidades.ECommerceConfiguracao configuracao, ECommercesDelivery.Entidades.TipoECommerce tipoECommerce)
		{
			_sistemaIntegracao = Enumerados.SistemaIntegracao._ERP360;
			_tipoECommerceDelivery = tipoECommerce;
			_eCommerceConfiguracao = configuracao;

			return this;
		}

		internal ECommerceDeliveryConfiguracao RetornaConfiguracaoECommerceDelivery()
		{
			// A null configuration is replaced by a new one and kept in the field, so later calls
			// reuse it and the result takes that object's property values.
			if (_eCommerceConfiguracao == null)
				_eCommerceConfiguracao = new ECommerces.Entidades.ECommerceConfiguracao();

			var configuracaoECommerceDelivery = new ECommerceDeliveryConfiguracao
			{
				WebService = _eCommerceConfiguracao.WebService,
				ChaveAPIAnotaMeuPedido = _eCommerceConfiguracao.ChaveAPIAnotaMeuPedido,
				Tipo = _tipoECommerceDelivery,
				EnviarTextoProduto = _eCommerceConfiguracao.EnviarTextoProduto,
				EnviarPrecoProduto = _eCommerceConfiguracao.EnviarPrecoProduto,
				EnviarEstoqueProduto = _eCommerceConfiguracao.EnviarEstoqueProduto,
				SistemaIntegracao = _sistemaIntegracao
			};

			return configuracaoECommerceDelivery;
		}

		internal ECommercesDelivery.Entidades.Produto RetornaProdutoDelivery(ECommercesDelivery.Entidades.Produto produtoDelivery, ECommerces.Entidades.Produto produto)
		{
			// An existing delivery product is updated in place and returned; otherwise a new one
			// is filled. produto and its Variantes must not be null.
			if (produtoDelivery == null) produtoDelivery = new ECommercesDelivery.Entidades.Produto();

			produtoDelivery.Ativo = produto.Ativo;
			produtoDelivery.CodigoProdutoIntegracao = produto.CodigoProdutoIntegracao;
			produtoDelivery.CodProduto = produto.Cod;
			produtoDelivery.CodProdutoECommerce = produto.CodProdutosEcommerce;
			produtoDelivery.CodProdutoGrupo = produto.CodProdutosGrupos;
			// The delivery side stores a discount percentage instead of a promotional price;
			// CalculaPercentualDescontoProduto does the conversion.
			produtoDelivery.Desconto = CalculaPercentualDescontoProduto(produto.Preco, produto.PrecoPromocao);
			produtoDelivery.Descricao = produto.Nome;
			produtoDelivery.Excluir = produto.Excluir;
			produtoDelivery.MensagemErro = produto.MensagemErro;
			produtoDelivery.Observacoes = produto.Texto;
			produtoDelivery.ValorUnitario = produto.Preco;
			produtoDelivery.CodUnidadeMedida = produto.CodUnidadeMedida;
			produtoDelivery.SiglaUnidadeMedida = produto.SiglaUnidadeMedida;
			produtoDelivery.DescricaoUnidadeMedida = produto.DescricaoUnidadeMedida;
			produtoDelivery.EstoqueDisponivel = produto.QuantidadeEstoque;
			// Every variant becomes an Adicional complement, and the new list replaces any
			// complements already on the delivery product.
			produtoDelivery.Complementos = produto.Variantes.Select(vari =>
			{
				// CodProdutoOpcional and CodProduto both take the variant's CodProdutos. The name
				// joins the grid labels: row description Tamanho, row P, column description Cor
				// and column Azul give "Tamanho: P - Cor: Azul". ChaveConversaoEntidades is
				// carried across so RetornaProduto can match the complement back to its variant.
				var produtoDeliveryOpcional = new ProdutoOpcionais
				{
					CodItemOpcional = vari.CodProdutosGradeTipo,
					CodProdutoOpcional = vari.CodProdutos,
					CodProduto = vari.CodProdutos,
					CodProdutoECommerce = vari.CodProdutosEcommerceVariantes,
					Nome = $"{vari.DescricaoLinhaGrade}: {vari.Linha} - {vari.DescricaoColunaGrade}: {vari.Coluna}",
					DescricaoGrupo = vari.DescricaoGrade,
					MensagemErro = vari.MensagemErro,
					TipoOpcional = ECommercesDelivery.TipoOpcional.Adicional,
					ValorUnitario = vari.Preco,
					EstoqueDisponivel = vari.QuantidadeEstoque,
					CodigoProdutoOpcionalIntegracao = vari.CodigoVarianteIntegracao,
					ChaveConversaoEntidades = vari.ChaveConversaoEntidades
				};
				return produtoDeliveryOpcional;
			}).ToList();

			return produtoDelivery;
		}

		internal ECommerces.Entidades.Produto RetornaProduto(ECommerces.Entidades.Produto produto, ECommercesDelivery.Entidades.Produto produtoDelivery)
		{
			// An existing product is updated in place. produtoDelivery must not be null, and the
			// Join below needs both produto.Variantes and produtoDelivery.Complementos to be
			// non-null.
			if (produto == null) produto = new ECommerces.Entidades.Produto();

			produto.Ativo = produtoDelivery.Ativo;
			produto.CodigoProdutoIntegracao = produtoDelivery.CodigoProdutoIntegracao.ToString();
			// A null CodProdutoECommerce becomes the default value of its underlying type.
			produto.CodProdutosEcommerce = produtoDelivery.CodProdutoECommerce.GetValueOrDefault();
			produto.CodProdutosGrupos = produtoDelivery.CodProdutoGrupo;
			produto.Excluir = produtoDelivery.Excluir;
			produto.MensagemErro = produtoDelivery.MensagemErro;
			produto.Nome = produtoDelivery.Descricao;
			produto.Preco = produtoDelivery.ValorUnitario;
			// Reverses the percentage written by RetornaProdutoDelivery: a value of 50 with
			// discount 20 gives 50 - 10 = 40. A zero discount gives a PrecoPromocao equal to
			// Preco, not zero.
			produto.PrecoPromocao = CalculaPrecoPromocao(produtoDelivery.ValorUnitario, produtoDelivery.Desconto);
			produto.Texto = produtoDelivery.Observacoes;
			produto.SiglaUnidadeMedida = produtoDelivery.SiglaUnidadeMedida;
			produto.QuantidadeEstoque = produtoDelivery.EstoqueDisponivel;
			// This is an inner join on ChaveConversaoEntidades. A variant with no complement
			// sharing its key drops out of the list, and a key shared by several complements
			// yields one variant per match. Each result is a new object that copies only the
			// listed variant properties, with the integration code and the error message taken
			// from the delivery complement.
			produto.Variantes = produto.Variantes.Join(
				produtoDelivery.Complementos,
				(vari) => vari.ChaveConversaoEntidades,
				(comp) => comp.ChaveConversaoEntidades,
				(vari, comp) => new ProdutoVariante
				{
					Cod = vari.Cod,
					CodProdutos = vari.CodProdutos,
					CodProdutosGradeTipo = vari.CodProdutosGradeTipo,
					CodProdutosEcommerceVariantes = vari.CodProdutosEcommerceVariantes,
					Preco = vari.Preco,
					PrecoPromocao = vari.PrecoPromocao,
					NomeProduto = vari.NomeProduto,
					DescricaoGrade = vari.DescricaoGrade,
					Altura = vari.Altura,
					Ativo = vari.Ativo,
					CodigoBarra = vari.CodigoBarra,
					CodigoVariacaoIntegracao = vari.CodigoVariacaoIntegracao,
					Coluna = vari.Coluna,
					Comprimento = vari.Comprimento,
					DescricaoColunaGrade = vari.DescricaoColunaGrade,
					DescricaoLinhaGrade = vari.DescricaoLinhaGrade,
					Excluir = vari.Excluir,
					Largura = vari.Largura,
					Linha = vari.Linha,
					Peso = vari.Peso,
					QuantidadeEstoque = vari.QuantidadeEstoque,
					CodigoVarianteIntegracao = comp.CodigoProdutoOpcionalIntegracao,
					MensagemErro = comp.MensagemErro
				}
			).ToList();

			return produto;
		}

		internal ECommercesDelivery.Entidades.ProdutoIntegradoFiltros RetornaProdutoDeliveryIntegradoFiltros(ECommerces.Entidades.ProdutoIntegradoFiltros produtoIntegradoFiltros)
		{
			// Maps the search name to Descricao and passes the paging values through unchanged.
			return new ECommercesDelivery.Entidades.ProdutoIntegradoFiltros
			{
				Descricao = produtoIntegradoFiltros.Nome,
				RegistrosPorPagina = produtoIntegradoFiltros.RegistrosPorPagina,
				PaginaCorrente = produtoIntegradoFiltros.PaginaCorrente
			};
		}

		internal ECommerces.Entidades.ProdutoIntegradoRetorno RetornaProdutosIntegrados(List<ECommercesDelivery.Entidades.ProdutoIntegrado> produtosDeliveryIntegrados, int pagina, int registrosPorPagina)
		{
			var produtosIntegradosDelivery = new ECommerces.Entidades.ProdutoIntegradoRetorno();

			// SKU is set to an empty string for products and for their variants.
			produtosIntegradosDelivery.ListaProdutosIntegrados = produtosDeliveryIntegrados.Select(prodD => new ECommerces.Entidades.ProdutoIntegrado
			{
				CodigoCategoriasIntegracao = prodD.CodProdutoGrupo.ToString(),
				CodigoProdutoIntegracao = prodD.CodigoProdutoIntegracao,
				Produto = prodD.Nome,
				SKU = string.Empty,
				ListaVariantes = prodD.ProdutosOpcionais.Select(po => new ProdutoVarianteIntegrado
				{
					CodigoVarianteIntegracao = po.CodigoProdutoOpcionalIntegracao,
					Descricao = po.Nome,
					SKU = string.Empty
				}).ToList()
			}).ToList();

			// TotalProdutos counts only the products passed into this call, not a total across
			// pages; the page number and page size are echoed from the arguments.
			produtosIntegradosDelivery.TotalProdutos = produtosIntegradosDelivery.ListaProdutosIntegrados.Count;
			produtosIntegradosDelivery.Pagina = pagina;
			produtosIntegradosDelivery.RegistrosPorPagina = registrosPorPagina;

			return produtosIntegradosDelivery;
		}

		internal ECommercesDelivery.Entidades.PedidoFiltros RetornaPedidoDeliveryFiltros(ECommerces.Entidades.PedidoFiltros pedidoFiltros)
		{
			// A null or whitespace Status becomes 99; any other text is converted with the Int
			// extension.
			return new ECommercesDelivery.Entidades.PedidoFiltros
			{
				Pesquisa = new PedidoDeliveryFiltrosPesquisa
				{
					Status = !string.IsNullOrWhiteSpace(pedidoFiltros.Status) ? pedidoFiltros.Status.Int() : 99,
					DataInicial = pedidoFiltros.DataInicial,
					DataFinal = pedidoFiltros.DataFinal
				}
			};
		}

		internal ECommerces.Entidades.PedidoRetorno RetornaPedidos(ECommerces.Entidades.PedidoFiltros pedidoFiltros, List<ECommercesDelivery.Entidades.Pedido> pedidosDelivery)
		{
			// TotalPedidos is the count of orders received, and the paging values come from the
			// filters. Id and Numero both take CodPedidoIntegracao, and each order needs a
			// non-null Cliente.
			var pedidosRetorno = new ECommerces.Entidades.PedidoRetorno
			{
				Pagina = pedidoFiltros.PaginaCorrente,
				RegistrosPorPagina = pedidoFiltros.RegistrosPorPagina,
				TotalPedidos = pedidosDelivery.Count,
				ListaPedidos = pedidosDelivery.Select(ped => new ECommerces.Entidades.Pedido
				{
					Id = ped.CodPedidoIntegracao,
					Numero = ped.CodPedidoIntegracao,
					CompradorNome = ped.Cliente.Nome,
					CompradorTelefone = ped.Cliente.Telefone,
					DataCriacaoString = ped.DataCompraFormatado.ToString(),
					Status = ped.StatusDescricao,
					ValorTotal = ped.TotalPedido
				}).ToList()
			};

			return pedidosRetorno;
		}

		internal ECommerces.Entidades.Pedido RetornaPedido(ECommercesDelivery.Entidades.Pedido pedidoDelivery)
		{
			// Runs first because its ClienteCpf feeds the buyer built below, and its status,
			// situation and final-consumer flag fill the order.
			var statusSituacao = TratarDadosPedidoDelivery(pedidoDelivery.StatusDescricao);

			var enderecoDefault = MontaEntidadePedidoEndereco(pedidoDelivery);
			var comprador = MontaEntidadePedidoComprador(pedidoDelivery, enderecoDefault, statusSituacao.ClienteCpf);
			var itens = MontaEntidadePedidoItens(pedidoDelivery.Itens);

			// A zero delivery fee makes the order SemFrete, and any other fee FixoPorLoja.
			// Discounts are summed, so 2.00 and 3.50 give 5.50. The card brand reads "description
			// - type description" only when a brand description exists.
			// PossuiPagamentoOnlineNaoAprovado is true when at least one payment is PagoOnline and
			// not approved.
			var pedidosRetorno = new ECommerces.Entidades.Pedido
			{
				Id = pedidoDelivery.CodPedidoIntegracao,
				Numero = pedidoDelivery.CodPedidoIntegracao,
				DataCriacao = pedidoDelivery.DataCompra,
				CompradorNome = pedidoDelivery.Cliente.Nome,
				CompradorTelefone = pedidoDelivery.Cliente.Telefone,
				ValorFrete = pedidoDelivery.TaxaEntrega,
				TipoFrete = pedidoDelivery.TaxaEntrega == decimal.Zero ? TipoFrete.SemFrete : TipoFrete.FixoPorLoja,
				ValorDescontos = pedidoDelivery.Descontos.Sum(x => x.Valor),
				ValorTotal = pedidoDelivery.TotalPedido,
				Status = pedidoDelivery.StatusDescricao,
				TipoStatus = statusSituacao.TipoStatus,
				Situacao = statusSituacao.TipoSituacao,
				Comprador = comprador,
				ListaPedidoItens = itens,
				FormaDeEnvio = pedidoDelivery.FormaDeEnvio,
				FormaDePagamento = RetornaFormasPagamento(pedidoDelivery.FormasPagamento, pedidoDelivery.Troco),
				MeioDePagamento = string.Empty,
				BandeiraCartao = string.IsNullOrWhiteSpace(pedidoDelivery.BandeiraCartaoDescricao) ? string.Empty : $"{pedidoDelivery.BandeiraCartaoDescricao} - {pedidoDelivery.TipoBandeiraCartao.RetornaDescricaoDoEnumerado(true)}",
				Observacoes = string.Empty,
				CpfConsumidorFinal = statusSituacao.CpfConsumidorFinal,
				PossuiPagamentoOnlineNaoAprovado = pedidoDelivery.FormasPagamento.Where(x => x.TipoPagamento == ECommercesDelivery.TipoPagamentoDelivery.PagoOnline && !x.PagamentoOnlineAprovado).Count() > 0
			};

			return pedidosRetorno;
		}

		#endregion

		#region "MétodosInternos"
		private ECommerces.Entidades.Endereco MontaEntidadePedidoEndereco(ECommercesDelivery.Entidades.Pedido pedidoDelivery)
		{
			// Id is 0, and the phone comes from the customer rather than the address;
			// Cliente.Endereco must be present.
			return new ECommerces.Entidades.Endereco
			{
				Id = 0,
				Logradouro = pedidoDelivery.Cliente.Endereco.EnderecoLogradouro,
				Numero = pedidoDelivery.Cliente.Endereco.EnderecoNumero,
				Complemento = pedidoDelivery.Cliente.Endereco.EnderecoComplemento,
				Bairro = pedidoDelivery.Cliente.Endereco.Bairro,
				PontoReferencia = pedidoDelivery.Cliente.Endereco.PontoReferencia,
				CEP = pedidoDelivery.Cliente.Endereco.Cep,
				Cidade = pedidoDelivery.Cliente.Endereco.Cidade,
				Estado = pedidoDelivery.Cliente.Endereco.Estado,
				Telefone = pedidoDelivery.Cliente.Telefone
			};
		}

		private ECommerces.Entidades.Comprador MontaEntidadePedidoComprador(ECommercesDelivery.Entidades.Pedido pedidoDelivery, ECommerces.Entidades.Endereco enderecoDefault, string clienteCpf)
		{
			// The buyer is always a natural person with an empty CNPJ. A non-blank clienteCpf
			// overrides the customer's CPFCNPJ, which is used only when clienteCpf is blank.
			return new ECommerces.Entidades.Comprador
			{
				Nome = pedidoDelivery.Cliente.Nome,
				TipoPessoa = TipoPessoa.PessoaFisica,
				CPF = string.IsNullOrWhiteSpace(clienteCpf) ? pedidoDelivery.Cliente.CPFCNPJ : clienteCpf,
				CNPJ = string.Empty,
				Email = pedidoDelivery.Cliente.Email,
				EnderecoDefault = enderecoDefault
			};
		}

		private List<PedidoItem> MontaEntidadePedidoItens(List<PedidoItens> pedidoDeliveryItens)
		{
			// Price is net of the unit discount, so ValorUnitario 10.00 with DescontoUnitario 1.50
			// gives 8.50; quantity uses QuantidadeLiquida.
			var itens = pedidoDeliveryItens.Select(pedIt => new PedidoItem
			{
				Nome = pedIt.Descricao,
				Quantidade = pedIt.QuantidadeLiquida,
				Preco = pedIt.ValorUnitario - pedIt.DescontoUnitario,
				CodigoIntegracao = RetornaCodigoProdutoIntegracao(pedIt),
				ObservacoesNF = pedIt.Observacao
			}).ToList();

			return itens;
		}

		private DadosTratamento TratarDadosPedidoDelivery(string statusDescricao)
		{
			var dadosTratamento = new DadosTratamento();

			// Every branch starts the order as Aberto and Normal.
			switch (_tipoECommerceDelivery)
			{
				case ECommercesDelivery.Entidades.TipoECommerce.AnotaMeuPedido:
					dadosTratamento.TipoStatus = TipoStatus.Aberto;
					dadosTratamento.TipoSituacao = TipoSituacao.Normal;
					// For AnotaMeuPedido this fixed string is used as the buyer CPF, and the order
					// is flagged as final consumer.
					dadosTratamento.ClienteCpf = "00000000000";
					dadosTratamento.CpfConsumidorFinal = true;
					// The comparison ignores case through ToLower, so statusDescricao must not be
					// null. "entregue" closes the order, "cancelado" cancels its situation, and
					// any other text leaves Aberto and Normal.
					switch (statusDescricao.ToLower())
					{
						case "entregue":
							dadosTratamento.TipoStatus = TipoStatus.Fechado;
							break;

						case "cancelado":
							dadosTratamento.TipoSituacao = TipoSituacao.Cancelada;
							break;
					}
					break;

				default:
					dadosTratamento.TipoStatus = TipoStatus.Aberto;
					dadosTratamento.TipoSituacao = TipoSituacao.Normal;
					// Other platforms get an empty CPF, so MontaEntidadePedidoComprador falls back
					// to the customer's CPFCNPJ.
					dadosTratamento.ClienteCpf = string.Empty;
					dadosTratamento.CpfConsumidorFinal = false;
					break;
			}

			return dadosTratamento;
		}
		private string RetornaCodigoProdutoIntegracao(PedidoItens item)
		{
			switch (_tipoECommerceDelivery)
			{
				case ECommercesDelivery.Entidades.TipoECommerce.AnotaMeuPedido:
					// The first optional's code wins when it contains a hyphen and the part after
					// the first hyphen is not "0". "12-5" is returned, while "12-0" falls back to
					// the item's own code. Items without optionals also use the item code.
					if (item.Opcionais?.Count > 0)
						if (item.Opcionais.FirstOrDefault().CodProdutoOpcionalIntegracao.Contains("-") && item.Opcionais.FirstOrDefault().CodProdutoOpcionalIntegracao.Split('-')[1] != "0")
							return item.Opcionais.FirstOrDefault().CodProdutoOpcionalIntegracao;
					return item.CodProdutoIntegracao;

				default:
					// Platforms other than AnotaMeuPedido get no integration code.
					return string.Empty;
			}
		}

		private string RetornaFormasPagamento(List<PedidoFormaPagamento> formasPagamento, decimal troco)
		{
			string pagamentos = string.Empty;

			// Descriptions are joined with ", ", and an empty list gives an empty string. A
			// positive change amount appends " - Troco para: " followed by the value formatted by
			// FormatHelper.Valor.
			pagamentos = string.Join(", ", formasPagamento.Select(x => x.Descricao));
			if (troco > 0)
				pagamentos += $" - Troco para: {FormatHelper.Valor(troco, 2, 2)}";

			return pagamentos;
		}

		private decimal CalculaPercentualDescontoProduto(decimal precoVenda, decimal precoPromocao)
		{
			// Returns the discount percent implied by the promotional price, with the ratio passed
			// through Round(2): price 50 and promotion 40 give 100 - 80 = 20. If either value is
			// zero or negative the result is 0, so a product without a promotion carries no
			// discount.
			return precoPromocao > decimal.Zero && precoVenda > decimal.Zero
				? 100 - ((precoPromocao * 100) / precoVenda).Round(2)
				: decimal.Zero;
		}

		private decimal CalculaPrecoPromocao(decimal precoVenda, decimal desconto)
		{
			// Inverse of CalculaPercentualDescontoProduto, with the discount amount passed through
			// Round(2): 50 at 20 percent gives 50 - 10 = 40. A price of zero or less returns 0
			// whatever the discount.
			return precoVenda > decimal.Zero
				? precoVenda - ((desconto * precoVenda) / 100).Round(2)
				: decimal.Zero;
		}
		#endregion
	}

	/// <summary>
	/// Identifies the integration system; asECommerce always selects _ERP360.
	/// </summary>
	public class Enumerados
	{
		public enum SistemaIntegracao
		{
			_1Clic = 1,
			_ERP360 = 2
		}
	}
}
