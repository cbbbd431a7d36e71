/*
 * Holds the full configuration of one e-commerce integration as a plain data object. It carries
 * the owning company, the platform type, price-table codes and last-integration timestamps. It
 * also carries the send flags for product data, connection credentials for several platforms,
 * customer-portal options, and child lists of categories, statuses, payment forms and portal stock
 * companies. It has no behaviour beyond its constructor, which prepares four of the seven child
 * lists. The items of EcommerceStatusIntegracao are the same model that GravarStatusIntegracao
 * turns into table rows.
 */
using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Categorias.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.EmpresasEstoquePortal.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusAtualizacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusCancelamento.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusIntegracao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.UsuariosTeste.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using IndicadorIntermediador = Jalritor.ERP.Dominio.Repositorio.ModelERP.IndicadorIntermediador;
using IntegraCom = Jalritor.ERP.Dominio.Repositorio.ModelERP.IntegraCom;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Entidades
{
    public class MV_ECommerce
    {
        /// <summary>
        /// Only the category list and the three status lists below are created.
        /// EcommerceStatusCancelamento, EcommerceFormasPagamento and EcommerceEmpresasEstoquePortal
        /// start as null, so code that adds to or loops over them on a new instance needs to assign
        /// a list first.
        /// </summary>
        public MV_ECommerce()
        {
            ECommerceCategorias = new List<MV_EcommerceCategorias>();
            ECommerceStatus = new List<MV_ECommerceStatus>();
            EcommerceStatusIntegracao = new List<MV_EcommerceStatusIntegracao>();
            EcommerceStatusAtualizacao = new List<MV_EcommerceStatusAtualizacao>();
        }

        public bool Editar { get; set; }

        public int Cod { get; set; }

        public int CodEmpresas { get; set; }

        public string Descricao { get; set; }

        public TipoECommerce Tipo { get; set; }

        /// <summary>
        /// The using alias at the top resolves this type to the ModelERP definition, and does the
        /// same for IntegraCom below.
        /// </summary>
        public IndicadorIntermediador IndicadorIntermediador { get; set; }

        public IntegraCom IntegraCom { get; set; }

        /// <summary>
        /// This is a plain int, so the main price table always has a value, 0 when never set. The
        /// promotional, cash and marketplace price tables that follow are int? and may stay null.
        /// </summary>
        public int CodProdutosPrecosTiposPreco { get; set; }

        public int? CodProdutosPrecosTiposPrecoPromocao { get; set; }

        public int? CodProdutosPrecosTiposPrecoAVista { get; set; }

        public int? CodProdutosPrecosTiposPrecoMercadoLivre { get; set; }

        /// <summary>
        /// These four stamps are non-nullable, so a configuration that was never integrated still
        /// holds DateTime.MinValue rather than null. The promotion dates and DataInicioEnvioNotas
        /// further down are DateTime? and can be null.
        /// </summary>
        public DateTime DataUltimaIntegracao { get; set; }

        public DateTime DataUltimaIntegracaoProdutos { get; set; }

        public DateTime DataUltimaIntegracaoPrecos { get; set; }

        public DateTime DataUltimaIntegracaoEstoque { get; set; }

        /// <summary>
        /// Non-nullable flags like these read false when left unset. The bool? options, such as
        /// EnviarMarcaProduto, EnviarGradeProduto and the customer-portal settings, read null
        /// instead, which gives them a third, unset state distinct from false.
        /// </summary>
        public bool CadastrarClientesAutomaticamente { get; set; }

        public bool ConcatenarReferenciaDescricaoProdutos { get; set; }

        public bool ConverterProdutosEmbalagem { get; set; }

        public bool EnviarDescricaoProduto { get; set; }

        public bool EnviarTextoProduto { get; set; }

        public bool EnviarReferenciaProduto { get; set; }

        public bool EnviarCodigoProdutoReferenciaProduto { get; set; }

        public bool EnviarPrecoProduto { get; set; }

        public bool EnviarPesoProduto { get; set; }

        public bool EnviarEstoqueProduto { get; set; }

        public bool EnviarDimensaoProduto { get; set; }

        public bool EnviarImagemProduto { get; set; }

        public bool EnviarVideoProduto { get; set; }

        public bool? EnviarMarcaProduto { get; set; }

        public bool? EnviarGradeProduto { get; set; }

        public bool EnviarNCMProduto { get; set; }

        public bool EnviarCESTProduto { get; set; }

        /// <summary>
        /// From here on the model carries connection data for each platform, grouped by the suffix
        /// on each property name. Nothing in this class links a group to Tipo, so which fields get
        /// filled rests with the code that builds the instance.
        /// </summary>
        public string WebService { get; set; }

        public int? CodFuncionarios { get; set; }

        public int? CodNaturezaOperacao { get; set; }

        public int? CodPedidoStatusEntrada { get; set; }

        public int? CodPedidoStatusBaixaTitulo { get; set; }

        public int? CodPreVendaConfiguradorStatusEntrada { get; set; }

        public int? CodPreVendaConfiguradorStatusBaixaTitulo { get; set; }

        public string TokenAcesso { get; set; }
        
        /// <summary>
        /// ClientID is an int? while ClientIDHub2b further down is a string, so the two are not
        /// interchangeable.
        /// </summary>
        public int? ClientID { get; set; }

        public string ClientSecret { get; set; }

        public string TokenNuvemShop { get; set; }

        public int? UserIDNuvemShop { get; set; }

        public string LoginMagento { get; set; }

        public string SenhaMagento { get; set; }

        public string StatusPedido { get; set; }

        public string ConsumerKeyTrayCommerce { get; set; }

        public string ConsumerSecretTrayCommerce { get; set; }

        public string Code { get; set; }

        public string AccessTokenTrayCommerce { get; set; }

        public string RefreshTokenTrayCommerce { get; set; }

        public DateTime? DataInicioPromocaoTrayCommerce { get; set; }

        public DateTime? DataFimPromocaoTrayCommerce { get; set; }

        public string ChaveAPILojaIntegrada { get; set; }

        public string ChaveAplicacaoLojaIntegrada { get; set; }

        public bool UtilizaPrazoEnvioEstoqueMinimo { get; set; }

        public string FormulaEstoqueDisponivel { get; set; }

        /// <summary>
        /// Being decimal?, a null here is distinct from a minimum of zero.
        /// </summary>
        public decimal? ValorPedidoMinimo { get; set; }

        /// <summary>
        /// TipoAmbienteDoocaCommerce is bool? and starts null, while TipoAmbienteMercadoLivre below
        /// is a plain bool and starts false.
        /// </summary>
        public bool? TipoAmbienteDoocaCommerce { get; set; }

        public string TokenDoocaCommerce { get; set; }

        public string TokenMagaZord { get; set; }

        public string SenhaMagaZord { get; set; }

        public string UrlRedirecionamentoMercadoLivre { get; set; }

        public string AppIDMercadoLivre { get; set; }

        public string ClientSecretMercadoLivre { get; set; }

        public bool TipoAmbienteMercadoLivre { get; set; }

        public string ChaveAPIAnotaMeuPedido { get; set; }

        /// <summary>
        /// Fully qualified to the integrations library's TipoFrete, a type outside this file's
        /// usings.
        /// </summary>
        public Jalritor.Integracoes.ECommerces.Entidades.TipoFrete TipoFrete { get; set; }

        public bool? NaoControlarEstoquePortalCliente { get; set; }

        public bool? BloquearVendaCategoriasDiferentesPortalCliente { get; set; }

        public bool? RetornarGrupoProdutos { get; set; }

        public bool? IntegrarDocumentosComProdutosInativos { get; set; }

        /// <summary>
        /// Nullable, so a configuration may leave the category source unset. The property shares
        /// its name with its type.
        /// </summary>
        public OrigemCategorias? OrigemCategorias { get; set; }

        public TipoCadastroVariacaoProdutoTrayCommerce TipoCadastroVariacaoProdutoTrayCommerce { get; set; }

        public string CNPJIntermediador { get; set; }

        public int? CodIntermediador { get; set; }

        public string IdentificacaoCadastroIntermediador { get; set; }

        public UnidadeMedidaPeso UnidadeMedidaPeso { get; set; }

        public bool? MostrarProdutosEstoqueMaiorZero { get; set; }

        public string TokenHub2b { get; set; }

        public int? IDTenantHub2b { get; set; }

        public string ClientIDHub2b { get; set; }

        public string ClientSecretHub2b { get; set; }

        public string LoginHub2b { get; set; }

        public string SenhaHub2b { get; set; }

        public string AccessTokenHub2b { get; set; }

        public string RefreshTokenHub2b { get; set; }

        public bool? ImportarInformacoesClientesLetraMaiuscula { get; set; }

        public bool? NaoAtualizarDadosCadastrais { get; set; }

        public bool? AtualizarPedidosNotasFiscaisEmitidas { get; set; }

        public bool? UtilizarControleQuantidadeEmbalagemPedidoPortalCliente { get; set; }

        public string TokenVNDA { get; set; }

        public bool? UtilizarControleGradeProdutosPortalCliente { get; set; }

        public bool? MostrarEstoqueProdutosPortalCliente { get; set; }

        public bool GravarGrupos { get; set; }

        public DateTime? DataInicioEnvioNotas { get; set; }

        public bool? EnviarEstoqueDisponívelMaiorQueZero { get; set; }

        public string ApplicationTokenMercos { get; set; }

        public string CompanyTokenMercos { get; set; }

        public bool IntegrarTitulos { get; set; }

        public bool IntegrarPedidosPreVendaVendedorCliente { get; set; }

        public bool IntegrarDadosEnvio { get; set; }

        public bool IntegrarTransportadora { get; set; }

        public bool IntegrarProdutosPeloValorLiquido { get; set; }

        public bool? EnviarApenasProdutosGradesAssociados { get; set; }

        public bool HabilitarAtualizacaoDocumentos { get; set; }

        public int? CodTokenAPI { get; set; }

        public bool AtualizarDadosCadastroClienteIntegracaoPedido { get; set; }

        public List<MV_EcommerceCategorias> ECommerceCategorias { get; set; }

        public List<MV_ECommerceStatus> ECommerceStatus { get; set; }

        public List<MV_EcommerceStatusIntegracao> EcommerceStatusIntegracao { get; set; }

        public List<MV_EcommerceStatusAtualizacao> EcommerceStatusAtualizacao { get; set; }

        public List<MV_EcommerceStatusCancelamento> EcommerceStatusCancelamento { get; set; }

        public List<MV_FormasPagamento> EcommerceFormasPagamento { get; set; }

        public List<MV_EcommerceEmpresasEstoquePortal> EcommerceEmpresasEstoquePortal { get; set; }
    }
}
