// Members of TAB_ECommerce that the store integrations read and write (ConfiguracaoEcommerce hands them to
// 018's store configuration, RenovacaoToken writes the renewed tokens back, the order, product and portal
// rules read the store's options); the map leaves them to EF's conventions.
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ECommerce : EntidadeRN, IEntidade
    {
        public string Descricao { get; set; }
        /// <summary>
        /// Tipo is a non-nullable enum, so a new instance starts at the enum's zero value until it
        /// is set.
        /// </summary>
        public TipoECommerce Tipo { get; set; }
        public string WebService { get; set; }

        /// <summary>
        /// ClientID is a nullable int while ClientSecret and Code are strings, so code that reads
        /// ClientID must handle null.
        /// </summary>
        public int? ClientID { get; set; }
        public string ClientSecret { get; set; }
        public string Code { get; set; }

        /// <summary>
        /// Each group of credential fields below carries a platform suffix in its names. Only the
        /// fields that match Tipo are expected to be filled in, and the rest may stay null.
        /// </summary>
        public string TokenNuvemShop { get; set; }
        public int? UserIDNuvemShop { get; set; }

        public string LoginMagento { get; set; }
        public string SenhaMagento { get; set; }

        public string ConsumerKeyTrayCommerce { get; set; }
        public string ConsumerSecretTrayCommerce { get; set; }
        public string AccessTokenTrayCommerce { get; set; }
        /// <summary>
        /// Access and refresh tokens are kept as plain strings next to the keys used to obtain
        /// them.
        /// </summary>
        public string RefreshTokenTrayCommerce { get; set; }
        public TipoCadastroVariacaoProdutoTrayCommerce TipoCadastroVariacaoProdutoTrayCommerce { get; set; }
        /// <summary>
        /// Both promotion dates are nullable, so either end of the period may be missing.
        /// </summary>
        public DateTime? DataInicioPromocaoTrayCommerce { get; set; }
        public DateTime? DataFimPromocaoTrayCommerce { get; set; }

        public string ChaveAPILojaIntegrada { get; set; }
        public string ChaveAplicacaoLojaIntegrada { get; set; }

        /// <summary>
        /// TipoAmbienteDoocaCommerce is bool? while TipoAmbienteMercadoLivre is a plain bool, so
        /// only the first can be null and needs a ?? or == true when read.
        /// </summary>
        public bool? TipoAmbienteDoocaCommerce { get; set; }
        public string TokenDoocaCommerce { get; set; }

        public string TokenMagaZord { get; set; }
        public string SenhaMagaZord { get; set; }

        public string UrlRedirecionamentoMercadoLivre { get; set; }
        public string AppIDMercadoLivre { get; set; }
        public string ClientSecretMercadoLivre { get; set; }
        public bool TipoAmbienteMercadoLivre { get; set; }
        public string AccessTokenMercadoLivre { get; set; }
        public string RefreshTokenMercadoLivre { get; set; }

        public string ChaveAPIAnotaMeuPedido { get; set; }

        public string TokenHub2b { get; set; }
        public int? IDTenantHub2b { get; set; }
        public string ClientIDHub2b { get; set; }
        public string ClientSecretHub2b { get; set; }
        public string LoginHub2b { get; set; }
        public string SenhaHub2b { get; set; }
        public string AccessTokenHub2b { get; set; }
        public string RefreshTokenHub2b { get; set; }

        public string TokenVNDA { get; set; }
        public string ApplicationTokenMercos { get; set; }
        public string CompanyTokenMercos { get; set; }

        /// <summary>
        /// The plain bool Enviar* flags default to false on a new instance. EnviarMarcaProduto,
        /// EnviarGradeProduto and the two flags after EnviarCESTProduto are bool?, so they need ==
        /// true or ?? false when read.
        /// </summary>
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
        public bool? EnviarApenasProdutosGradesAssociados { get; set; }
        /// <summary>
        /// The property name contains an accented letter, and by convention the column name matches
        /// it exactly.
        /// </summary>
        public bool? EnviarEstoqueDisponívelMaiorQueZero { get; set; }

        /// <summary>
        /// Non-nullable enum, so it starts at the enum's zero value on a new instance.
        /// </summary>
        public UnidadeMedidaPeso UnidadeMedidaPeso { get; set; }
        public bool? AtualizarPedidosNotasFiscaisEmitidas { get; set; }
        /// <summary>
        /// DataInicioEnvioNotas is nullable, so code that reads it must handle a missing start
        /// date.
        /// </summary>
        public DateTime? DataInicioEnvioNotas { get; set; }
        public bool? NaoAtualizarDadosCadastrais { get; set; }
        public bool? UtilizarControleQuantidadeEmbalagemPedidoPortalCliente { get; set; }
        public bool HabilitarAtualizacaoDocumentos { get; set; }
        public bool IntegrarTitulos { get; set; }
        public bool IntegrarDadosEnvio { get; set; }

        /// <summary>
        /// IntegraCom is a non-nullable enum, while CodFuncionarios is an optional plain code with
        /// no navigation in this part of the class.
        /// </summary>
        public IntegraCom IntegraCom { get; set; }
        public int? CodFuncionarios { get; set; }
        public bool? ImportarInformacoesClientesLetraMaiuscula { get; set; }
        public bool IntegrarPedidosPreVendaVendedorCliente { get; set; }
        public bool AtualizarDadosCadastroClienteIntegracaoPedido { get; set; }
        public bool ConcatenarReferenciaDescricaoProdutos { get; set; }
        public bool UtilizaPrazoEnvioEstoqueMinimo { get; set; }

        /// <summary>
        /// Stores the validation type and the context in the base class's fields and runs the base
        /// Validar. This part of the class overrides neither ValidarAoIncluir nor
        /// ValidarAoAtualizar.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
