namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce.Entidades
{
    using System;
    using System.Collections.Generic;
    using Evvavex.Util;
    using Jalritor.Integracoes.ECommerces.Entidades;
    using Jalritor.Util.UI.Mensagens.Exception;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.Integracoes.ECommerces;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce.Entidades;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido;
    using Jalritor.Integracoes;

    /// <summary>
    /// Internal, so visible only inside this assembly, unlike MV_Cidades and PedidosECommerce,
    /// which are public.
    /// </summary>
    internal class ClientesVendedores
    {
        /// <summary>
        /// Both codes are non-nullable ints, so an unset value reads as 0, not null.
        /// </summary>
        public int CodClientes { get; set; }
        public int CodVendedores { get; set; }
        /// <summary>
        /// A bool that defaults to false when not set; CPF and CNPJ are kept side by side as
        /// separate strings.
        /// </summary>
        public bool TipoPessoa { get; set; }
        public string CPF { get; set; }
        public string CNPJ { get; set; }
        public bool Ativo { get; set; }
    }

    public class MV_Cidades
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }

    /// <summary>
    /// Keeps the integration's address code and the local address code on one record; both are
    /// plain ints, so a missing one reads as 0.
    /// </summary>
    internal class ClientesEnderecoECommerce
    {
        public TipoEndereco Tipo { get; set; }
        public int CodigoEnderecoIntegracaoEcommerce { get; set; }
        public int CodClientesEnderecos { get; set; }
        public string Endereco { get; set; }
        public string EnderecoNumero { get; set; }
        public string EnderecoComplemento { get; set; }
        public string Bairro { get; set; }
        public string PontoReferencia { get; set; }
        /// <summary>
        /// The city is carried both as a code and as text; an unset code is 0 while an unset name
        /// is null.
        /// </summary>
        public int CodCidades { get; set; }
        public string Cidade { get; set; }
        public string CEP { get; set; }
    }

    /// <summary>
    /// Cabeçalho do Pedido.
    /// </summary>
    public class PedidosECommerce
    {
        /// <summary>
        /// Código do Pedido.
        /// </summary>
        public int Cod { get; set; }

        /// <summary>
        /// Código da empresa.
        /// </summary>
        public int? CodEmpresas { get; set; }

        /// <summary>
        /// Código do Cliente.
        /// </summary>
        public int? CodClientes { get; set; }

        /// <summary>
        /// Date do pedido.
        /// </summary>
        public DateTime? Data { get; set; }

        /// <summary>
        /// Identificação do tipo do Pedido.
        /// </summary>
        public string Tipo { get; set; }

        /// <summary>
        /// Número do Pedido.
        /// </summary>
        public long? Numero { get; set; }

        /// <summary>
        /// Código do Vendedor.
        /// </summary>
        public int? CodFuncionarios { get; set; }

        /// <summary>
        /// Descontos.
        /// </summary>
        public decimal? Descontos { get; set; }

        /// <summary>
        /// Observações
        /// </summary>
        public string Observacoes { get; set; }

        /// <summary>
        /// Número de origem para Pedidos de Crashier, para Pedidos Importados do Importador do Sebrae guarda o número do arquivo de origem.
        /// CUIDADO com o tamanho o campo que é VARCHAR pequeno!
        /// </summary>
        public string NumeroOrigem { get; set; }

        /// <summary>
        /// Tipo do Frete.
        /// </summary>
        public int? TipoFrete { get; set; }

        /// <summary>
        /// Status do Pedido.
        /// </summary>
        public byte? Status { get; set; }

        /// <summary>                                
        /// Valor do Frete.
        /// </summary>
        public decimal? ValorFrete { get; set; }

        /// <summary>
        /// ID da não conformidade integrada
        /// </summary>
        public int? IntegracaoID { get; set; }

        /// <summary>
        /// O Pedido foi Integrado para integraçao Ecommerce
        /// </summary>
        public bool? IntegradoECommerce { get; set; }

        /// <summary>
        /// Código do Endereço de Entrega do Pedido
        /// </summary>
        public int? CodClientesEnderecos { get; set; }

        /// <summary>
        /// Código do Ecommerce que originou o pedido
        /// </summary>
        public int? CodECommerce { get; set; }

        /// <summary>
        /// O Pedido está sob essa situação dependendo do Status
        /// </summary>
        public string Situacao { get; set; }

        /// <summary>                 
        /// Iniciar um pedido em aberto
        /// </summary>
        public bool Editar { get; set; }

        /// <summary>
        /// Pedido das Rupturas listadas para o pedido de retorno de carga
        /// </summary>
        public List<TAB_PedidosRupturas> TAB_PedidosRupturas { get; set; }

        /// <summary>
        /// Itens do Pedido.
        /// </summary>
        public List<TAB_PedidosItens> TAB_PedidosItens { get; set; }

        /// <summary>
        /// Coleção de todos os lotes.
        /// </summary>
        public List<TAB_PedidosItensLote> TAB_PedidosItensLotes { get; set; }
    }

    /// <summary>
    /// CodProdutos is required (0 when unset) while CodProdutosGradeTipo is nullable; the
    /// integration's product and variant codes are strings, not ints.
    /// </summary>
    internal class PedidosItemVinculadoECommerce
    {
        public int CodProdutos { get; set; }
        public int? CodProdutosGradeTipo { get; set; }
        public string CodigoProdutoIntegracao { get; set; }
        public string CodigoVarianteIntegracao { get; set; }
        public bool Catalogo { get; set; }
    }
}
