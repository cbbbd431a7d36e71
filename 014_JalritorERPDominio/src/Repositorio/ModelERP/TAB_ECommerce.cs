/*
 * Store configuration entity: the owning company, the price types used for the regular,
 * promotional, cash and marketplace prices, and the pre-sale statuses for entry and for title
 * settlement. It also holds optional links to a token, an intermediary code and an operation
 * nature. Many tables point back at one configuration through the collections below. The other
 * partial halves of TAB_ECommerce add the platform credentials, the sending flags and Validar to
 * this same class.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ECommerce
	{
		/// <summary>
		/// Each collection starts as an empty HashSet, so related rows can be added to a new
		/// configuration before it is saved. The virtual navigations let EF's lazy-loading proxies
		/// replace them when the entity is loaded.
		/// </summary>
		public TAB_ECommerce()
		{
			this.TAB_ClientesECommerce = new HashSet<TAB_ClientesECommerce>();
			this.TAB_Clientes_CodEcommerceUltimaAlteracao = new HashSet<TAB_Clientes>();
			this.TAB_ECommerceEmpresasEstoquePortal = new HashSet<TAB_ECommerceEmpresasEstoquePortal>();
			this.TAB_ECommerceFuncionarios = new HashSet<TAB_ECommerceFuncionarios>();
			this.TAB_ECommerceNaturezaOperacao = new HashSet<TAB_ECommerceNaturezaOperacao>();
			this.TAB_ECommerceProdutosPrecosTipos = new HashSet<TAB_ECommerceProdutosPrecosTipos>();
			this.TAB_ECommerceStatus = new HashSet<TAB_ECommerceStatus>();
			this.TAB_ECommerceUsuariosTeste = new HashSet<TAB_ECommerceUsuariosTeste>();
			this.TAB_EcommerceCategorias = new HashSet<TAB_EcommerceCategorias>();
			this.TAB_EcommerceDestaques = new HashSet<TAB_EcommerceDestaques>();
			this.TAB_EcommerceFormasPagamento = new HashSet<TAB_EcommerceFormasPagamento>();
			this.TAB_EcommerceStatusAtualizacao = new HashSet<TAB_EcommerceStatusAtualizacao>();
			this.TAB_EcommerceStatusCancelamento = new HashSet<TAB_EcommerceStatusCancelamento>();
			this.TAB_EcommerceStatusIntegracao = new HashSet<TAB_EcommerceStatusIntegracao>();
			this.TAB_FinanceiroTitulosECommerce = new HashSet<TAB_FinanceiroTitulosECommerce>();
			this.TAB_Notas = new HashSet<TAB_Notas>();
			this.TAB_ProdutosECommerce = new HashSet<TAB_ProdutosECommerce>();
			this.TAB_ProdutosECommerceGrade = new HashSet<TAB_ProdutosECommerceGrade>();
			this.TAB_ProdutosECommerceGradeTipo = new HashSet<TAB_ProdutosECommerceGradeTipo>();
			this.TAB_ProdutosImagensECommerce = new HashSet<TAB_ProdutosImagensECommerce>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// ValorPedidoMinimo is nullable, so any comparison against an order total must handle
		/// null.
		/// </summary>
		public decimal? ValorPedidoMinimo { get; set; }
		public int? CodPreVendaConfiguradorStatusEntrada { get; set; }
		public int? CodPreVendaConfiguradorStatusBaixaTitulo { get; set; }
		/// <summary>
		/// CodEmpresas and CodProdutosPrecosTiposPreco are plain ints, so every configuration has a
		/// company and a regular price type. The other three price-type codes are optional.
		/// </summary>
		public int CodEmpresas { get; set; }
		public int? CodTokenAPI { get; set; }
		public int? CodIntermediador { get; set; }
		/// <summary>
		/// Four codes point at TAB_ProdutosPrecosTipos, each paired by name suffix with one
		/// navigation below. EF can't pair several keys to the same type by convention alone, so
		/// each pairing must be mapped explicitly.
		/// </summary>
		public int CodProdutosPrecosTiposPreco { get; set; }
		public int? CodProdutosPrecosTiposPrecoPromocao { get; set; }
		public int? CodProdutosPrecosTiposPrecoAVista { get; set; }
		public int? CodProdutosPrecosTiposPrecoMercadoLivre { get; set; }
		/// <summary>
		/// CodNaturezaOperacao is nullable, so TAB_NaturezaOperacao can be null even once it is
		/// loaded.
		/// </summary>
		public int? CodNaturezaOperacao { get; set; }

		/// <summary>
		/// TAB_Clientes has no Cod property in this part of the class, while
		/// TAB_Clientes_CodEcommerceUltimaAlteracao below is a second, separate relationship with
		/// the same client type.
		/// </summary>
		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
		/// <summary>
		/// Two navigations to TAB_PreVendaConfiguradorStatus, matching
		/// CodPreVendaConfiguradorStatusBaixaTitulo and CodPreVendaConfiguradorStatusEntrada by
		/// suffix. Both codes are nullable, so either navigation can be null.
		/// </summary>
		public virtual TAB_PreVendaConfiguradorStatus TAB_PreVendaConfiguradorStatus_BaixaTitulo { get; set; }
		public virtual TAB_PreVendaConfiguradorStatus TAB_PreVendaConfiguradorStatus_Entrada { get; set; }
		public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos_Preco { get; set; }
		public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos_PrecoAVista { get; set; }
		public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos_PrecoMercadoLivre { get; set; }
		public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos_PrecoPromocao { get; set; }
		public virtual TAB_TokenAPI TAB_TokenAPI { get; set; }
		public virtual ICollection<TAB_ClientesECommerce> TAB_ClientesECommerce { get; set; }
		/// <summary>
		/// Clients pointing at this configuration through their own CodEcommerceUltimaAlteracao
		/// key, as the navigation's name states.
		/// </summary>
		public virtual ICollection<TAB_Clientes> TAB_Clientes_CodEcommerceUltimaAlteracao { get; set; }
		public virtual ICollection<TAB_ECommerceEmpresasEstoquePortal> TAB_ECommerceEmpresasEstoquePortal { get; set; }
		public virtual ICollection<TAB_ECommerceFuncionarios> TAB_ECommerceFuncionarios { get; set; }
		public virtual ICollection<TAB_ECommerceNaturezaOperacao> TAB_ECommerceNaturezaOperacao { get; set; }
		public virtual ICollection<TAB_ECommerceProdutosPrecosTipos> TAB_ECommerceProdutosPrecosTipos { get; set; }
		public virtual ICollection<TAB_ECommerceStatus> TAB_ECommerceStatus { get; set; }
		public virtual ICollection<TAB_ECommerceUsuariosTeste> TAB_ECommerceUsuariosTeste { get; set; }
		public virtual ICollection<TAB_EcommerceCategorias> TAB_EcommerceCategorias { get; set; }
		public virtual ICollection<TAB_EcommerceDestaques> TAB_EcommerceDestaques { get; set; }
		public virtual ICollection<TAB_EcommerceFormasPagamento> TAB_EcommerceFormasPagamento { get; set; }
		public virtual ICollection<TAB_EcommerceStatusAtualizacao> TAB_EcommerceStatusAtualizacao { get; set; }
		public virtual ICollection<TAB_EcommerceStatusCancelamento> TAB_EcommerceStatusCancelamento { get; set; }
		public virtual ICollection<TAB_EcommerceStatusIntegracao> TAB_EcommerceStatusIntegracao { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulosECommerce> TAB_FinanceiroTitulosECommerce { get; set; }
		public virtual ICollection<TAB_Notas> TAB_Notas { get; set; }
		public virtual ICollection<TAB_ProdutosECommerce> TAB_ProdutosECommerce { get; set; }
		public virtual ICollection<TAB_ProdutosECommerceGrade> TAB_ProdutosECommerceGrade { get; set; }
		public virtual ICollection<TAB_ProdutosECommerceGradeTipo> TAB_ProdutosECommerceGradeTipo { get; set; }
		public virtual ICollection<TAB_ProdutosImagensECommerce> TAB_ProdutosImagensECommerce { get; set; }
	}
}
