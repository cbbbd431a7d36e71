/*
 * A price type that product prices, price formation, kit prices, client prices, promotion rules,
 * stores, users and several settings point at. The constructor fills every collection navigation
 * with an empty HashSet. The scalar fields hold the description, an inactive flag and a maximum
 * discount percentage. Some entities reference it more than once, each through its own foreign
 * key, so they appear here as several collections of the same type.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosPrecosTipos
	{
		/// <summary>
		/// Starting each collection empty lets code add prices, rules or links to a new price type
		/// before it is saved. Without this, calling Add on a fresh instance would throw a
		/// NullReferenceException.
		/// </summary>
		public TAB_ProdutosPrecosTipos()
		{
			this.TAB_AurynConfiguracoes = new HashSet<TAB_AurynConfiguracoes>();
			this.TAB_AurynTabelasPrecos = new HashSet<TAB_AurynTabelasPrecos>();
			this.TAB_ClientesProdutosPrecos = new HashSet<TAB_ClientesProdutosPrecos>();
			this.TAB_ConfiguradorCodigoBarrasEtiquetas = new HashSet<TAB_ConfiguradorCodigoBarrasEtiquetas>();
			this.TAB_ECommerceProdutosPrecosTipos = new HashSet<TAB_ECommerceProdutosPrecosTipos>();
			// TAB_ECommerce points at a price type in four separate roles: price, cash price,
			// Mercado Livre price and promotional price. Each role uses its own key, so one store
			// can appear in several of these four collections for the same price type.
			this.TAB_ECommerce_Preco = new HashSet<TAB_ECommerce>();
			this.TAB_ECommerce_PrecoAVista = new HashSet<TAB_ECommerce>();
			this.TAB_ECommerce_PrecoMercadoLivre = new HashSet<TAB_ECommerce>();
			this.TAB_ECommerce_PrecoPromocao = new HashSet<TAB_ECommerce>();
			this.TAB_PedidosConfiguradorCopia = new HashSet<TAB_PedidosConfiguradorCopia>();
			this.TAB_PedidosRupturas = new HashSet<TAB_PedidosRupturas>();
			this.TAB_ProdutosFormacaoPrecos = new HashSet<TAB_ProdutosFormacaoPrecos>();
			this.TAB_ProdutosKitPrecos = new HashSet<TAB_ProdutosKitPrecos>();
			this.TAB_ProdutosPrecos = new HashSet<TAB_ProdutosPrecos>();
			this.TAB_ProdutosPrecosMovimentacoes = new HashSet<TAB_ProdutosPrecosMovimentacoes>();
			this.TAB_ProdutosPrecosRegras = new HashSet<TAB_ProdutosPrecosRegras>();
			// A second collection of TAB_ProdutosPrecosRegras that follows a different key of that
			// entity, so a single rule may refer to two price types.
			this.TAB_ProdutosPrecosRegrasAtualizar = new HashSet<TAB_ProdutosPrecosRegras>();
			this.TAB_ProdutosPrecosTiposEmpresas = new HashSet<TAB_ProdutosPrecosTiposEmpresas>();
			this.TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos = new HashSet<TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos>();
			this.TAB_RegrasPromocoes = new HashSet<TAB_RegrasPromocoes>();
			this.TAB_SigiConfiguracoes = new HashSet<TAB_SigiConfiguracoes>();
			this.TAB_UsuariosProdutosPrecosTipos = new HashSet<TAB_UsuariosProdutosPrecosTipos>();
		}

		public int Cod { get; set; }
		public string Descricao { get; set; }
		/// <summary>
		/// Nullable flag: null and false both leave the type unmarked as inactive, so a filter on
		/// Inativo == false would drop the rows where it is null.
		/// </summary>
		public bool? Inativo { get; set; }
		public decimal? PercentualDescontoMaximo { get; set; }

		public virtual ICollection<TAB_AurynConfiguracoes> TAB_AurynConfiguracoes { get; set; }
		public virtual ICollection<TAB_AurynTabelasPrecos> TAB_AurynTabelasPrecos { get; set; }
		public virtual ICollection<TAB_ClientesProdutosPrecos> TAB_ClientesProdutosPrecos { get; set; }
		public virtual ICollection<TAB_ConfiguradorCodigoBarrasEtiquetas> TAB_ConfiguradorCodigoBarrasEtiquetas { get; set; }
		public virtual ICollection<TAB_ECommerceProdutosPrecosTipos> TAB_ECommerceProdutosPrecosTipos { get; set; }
		public virtual ICollection<TAB_ECommerce> TAB_ECommerce_Preco { get; set; }
		public virtual ICollection<TAB_ECommerce> TAB_ECommerce_PrecoAVista { get; set; }
		public virtual ICollection<TAB_ECommerce> TAB_ECommerce_PrecoMercadoLivre { get; set; }
		public virtual ICollection<TAB_ECommerce> TAB_ECommerce_PrecoPromocao { get; set; }
		public virtual ICollection<TAB_PedidosConfiguradorCopia> TAB_PedidosConfiguradorCopia { get; set; }
		public virtual ICollection<TAB_PedidosRupturas> TAB_PedidosRupturas { get; set; }
		public virtual ICollection<TAB_ProdutosFormacaoPrecos> TAB_ProdutosFormacaoPrecos { get; set; }
		public virtual ICollection<TAB_ProdutosKitPrecos> TAB_ProdutosKitPrecos { get; set; }
		public virtual ICollection<TAB_ProdutosPrecos> TAB_ProdutosPrecos { get; set; }
		public virtual ICollection<TAB_ProdutosPrecosMovimentacoes> TAB_ProdutosPrecosMovimentacoes { get; set; }
		public virtual ICollection<TAB_ProdutosPrecosRegras> TAB_ProdutosPrecosRegras { get; set; }
		public virtual ICollection<TAB_ProdutosPrecosRegras> TAB_ProdutosPrecosRegrasAtualizar { get; set; }
		public virtual ICollection<TAB_ProdutosPrecosTiposEmpresas> TAB_ProdutosPrecosTiposEmpresas { get; set; }
		public virtual ICollection<TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos> TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos { get; set; }
		public virtual ICollection<TAB_RegrasPromocoes> TAB_RegrasPromocoes { get; set; }
		public virtual ICollection<TAB_SigiConfiguracoes> TAB_SigiConfiguracoes { get; set; }
		public virtual ICollection<TAB_UsuariosProdutosPrecosTipos> TAB_UsuariosProdutosPrecosTipos { get; set; }
	}
}
