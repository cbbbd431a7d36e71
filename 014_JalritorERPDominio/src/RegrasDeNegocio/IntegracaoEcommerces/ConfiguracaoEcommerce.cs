// The store's row and its company read into the configuration 018's store clients take.
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.ECommerces.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces
{
    using TipoECommerceIntegracao = Jalritor.Integracoes.ECommercesDelivery.Entidades.TipoECommerce;

    /// <summary>
    /// Each call reads the store's row and company from the context again. No configuration is
    /// cached between calls.
    /// </summary>
    public class ConfiguracaoEcommerce
    {
        /// <summary>
        /// Shared with PesquisarECommerce, so both reads go through the same context.
        /// </summary>
        private readonly DataBaseEntities _db;
        /// <summary>
        /// Code of the store whose row is read on each call.
        /// </summary>
        private readonly int _codECommerce;

        /// <summary>
        /// The caller's context is used when given; otherwise the instance creates its own.
        /// </summary>
        public ConfiguracaoEcommerce(int codECommerce, DataBaseEntities db = null)
        {
            _codECommerce = codECommerce;
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The store's settings as its platform client needs them. An authorization code, when
        /// given, replaces the stored one (it is the code the platform just returned to the
        /// authorization page); the enums go across by their ids.
        /// </summary>
        public ECommerceConfiguracao RetornaConfiguracao(string codigoAutorizacao = null)
        {
            // The store's row is read first because its CodEmpresas locates the company below.
            var ecommerce = new PesquisarECommerce(_db).Pesquisar(_codECommerce);
            // Find returns a company already tracked by the context before going to the database,
            // and null when none matches. The null-conditional reads below then leave the
            // company's abbreviation and email null.
            var empresa = _db.TAB_Empresas.Find(ecommerce.CodEmpresas);

            // Tipo crosses from the ERP enum to the integration enum through its id, so both enums
            // need the same ids. TipoCadastroVariacaoProdutoTrayCommerce and UnidadeMedidaPeso are
            // cast through int, so their numeric values must line up. Nullable columns read
            // through GetValueOrDefault become 0, false or DateTime.MinValue. EmpresaAtiva is 0
            // without a session user. Code falls back to the stored code when the argument is
            // blank, but CodeMercadoLivre takes the argument as is, null when none was passed.
            return new ECommerceConfiguracao
            {
                Cod = ecommerce.Cod,
                Tipo = EnumHelper.RetornaEnum<TipoECommerceIntegracao>(EnumHelper.RetornaIdDoEnumerado(ecommerce.Tipo)),
                WebService = ecommerce.WebService,
                AbreviaturaEmpresa = empresa?.AbreviaturaEmpresa,
                EmailEmpresa = empresa?.Email,
                EmpresaAtiva = _db.SessionUser?.CodigoCliente ?? 0,
                EnderecoExternoSistema = _db.ConfGeral?.EnderecoExternoSistema,
                ClientID = ecommerce.ClientID.GetValueOrDefault(),
                ClientSecret = ecommerce.ClientSecret,
                Code = string.IsNullOrWhiteSpace(codigoAutorizacao) ? ecommerce.Code : codigoAutorizacao,
                TokenNuvemShop = ecommerce.TokenNuvemShop,
                UserIDNuvemShop = ecommerce.UserIDNuvemShop.GetValueOrDefault(),
                LoginMagento = ecommerce.LoginMagento,
                SenhaMagento = ecommerce.SenhaMagento,
                ConsumerKeyTrayCommerce = ecommerce.ConsumerKeyTrayCommerce,
                ConsumerSecretTrayCommerce = ecommerce.ConsumerSecretTrayCommerce,
                AccessTokenTrayCommerce = ecommerce.AccessTokenTrayCommerce,
                RefreshTokenTrayCommerce = ecommerce.RefreshTokenTrayCommerce,
                TipoCadastroVariacaoProdutoTrayCommerce = (TipoCadastroVariacaoProdutoTrayCommerce)(int)ecommerce.TipoCadastroVariacaoProdutoTrayCommerce,
                DataInicioPromocaoTrayCommerce = ecommerce.DataInicioPromocaoTrayCommerce.GetValueOrDefault(),
                DataFimPromocaoTrayCommerce = ecommerce.DataFimPromocaoTrayCommerce.GetValueOrDefault(),
                ChaveAPILojaIntegrada = ecommerce.ChaveAPILojaIntegrada,
                ChaveAplicacaoLojaIntegrada = ecommerce.ChaveAplicacaoLojaIntegrada,
                TipoAmbienteDoocaCommerce = ecommerce.TipoAmbienteDoocaCommerce.GetValueOrDefault(),
                TokenDoocaCommerce = ecommerce.TokenDoocaCommerce,
                TokenMagaZord = ecommerce.TokenMagaZord,
                SenhaMagaZord = ecommerce.SenhaMagaZord,
                UrlRedirecionamentoMercadoLivre = ecommerce.UrlRedirecionamentoMercadoLivre,
                AppIDMercadoLivre = ecommerce.AppIDMercadoLivre,
                ClientSecretMercadoLivre = ecommerce.ClientSecretMercadoLivre,
                TipoAmbienteMercadoLivre = ecommerce.TipoAmbienteMercadoLivre,
                AccessTokenMercadoLivre = ecommerce.AccessTokenMercadoLivre,
                RefreshTokenMercadoLivre = ecommerce.RefreshTokenMercadoLivre,
                CodeMercadoLivre = codigoAutorizacao,
                ChaveAPIAnotaMeuPedido = ecommerce.ChaveAPIAnotaMeuPedido,
                TokenHub2b = ecommerce.TokenHub2b,
                IDTenantHub2b = ecommerce.IDTenantHub2b.GetValueOrDefault(),
                ClientIDHub2b = ecommerce.ClientIDHub2b,
                ClientSecretHub2b = ecommerce.ClientSecretHub2b,
                LoginHub2b = ecommerce.LoginHub2b,
                SenhaHub2b = ecommerce.SenhaHub2b,
                AccessTokenHub2b = ecommerce.AccessTokenHub2b,
                RefreshTokenHub2b = ecommerce.RefreshTokenHub2b,
                TokenVNDA = ecommerce.TokenVNDA,
                ApplicationTokenMercos = ecommerce.ApplicationTokenMercos,
                CompanyTokenMercos = ecommerce.CompanyTokenMercos,
                EnviarDescricaoProduto = ecommerce.EnviarDescricaoProduto,
                EnviarTextoProduto = ecommerce.EnviarTextoProduto,
                EnviarReferenciaProduto = ecommerce.EnviarReferenciaProduto,
                EnviarCodigoProdutoReferenciaProduto = ecommerce.EnviarCodigoProdutoReferenciaProduto,
                EnviarPrecoProduto = ecommerce.EnviarPrecoProduto,
                EnviarPesoProduto = ecommerce.EnviarPesoProduto,
                EnviarEstoqueProduto = ecommerce.EnviarEstoqueProduto,
                EnviarDimensoesProduto = ecommerce.EnviarDimensaoProduto,
                EnviarImagemProduto = ecommerce.EnviarImagemProduto,
                EnviarVideoProduto = ecommerce.EnviarVideoProduto,
                EnviarMarcaProduto = ecommerce.EnviarMarcaProduto.GetValueOrDefault(),
                EnviarNCMProduto = ecommerce.EnviarNCMProduto,
                EnviarCESTProduto = ecommerce.EnviarCESTProduto,
                EnviarApenasProdutosGradesAssociados = ecommerce.EnviarApenasProdutosGradesAssociados.GetValueOrDefault(),
                EnviarEstoqueDisponívelMaiorQueZero = ecommerce.EnviarEstoqueDisponívelMaiorQueZero.GetValueOrDefault(),
                UnidadeMedidaPeso = (UnidadeMedidaPeso)(int)ecommerce.UnidadeMedidaPeso,
                AtualizarPedidosNotasFiscaisEmitidas = ecommerce.AtualizarPedidosNotasFiscaisEmitidas,
                DataInicioEnvioNotas = ecommerce.DataInicioEnvioNotas,
                NaoAtualizarDadosCadastrais = ecommerce.NaoAtualizarDadosCadastrais.GetValueOrDefault(),
                UtilizarControleQuantidadeEmbalagemPedidoPortalCliente = ecommerce.UtilizarControleQuantidadeEmbalagemPedidoPortalCliente,
                HabilitarAtualizacaoDocumentos = ecommerce.HabilitarAtualizacaoDocumentos,
                CodTokenAPI = ecommerce.CodTokenAPI,
                IntegrarTitulos = ecommerce.IntegrarTitulos,
                IntegrarDadosEnvio = ecommerce.IntegrarDadosEnvio,
                CodProdutosPrecosTiposPrecoPromocao = ecommerce.CodProdutosPrecosTiposPrecoPromocao.GetValueOrDefault()
            };
        }
    }
}
