/*
 * Gets new access tokens for an e-commerce integration and writes them to its TAB_ECommerce row,
 * or clears expired tokens and starts renewal again. GeraTokenEcommerce builds the integration
 * configuration, asks the integration library for tokens, copies every token field back and saves.
 * RemoveTokenExpirado blanks the tokens for the row's type, saves, then either calls
 * GeraTokenEcommerce or redirects the current HTTP response to the platform's authorization page.
 * The two methods call each other, but the TrayCommerce failure path passes removeRefreshToken as
 * true, and that path never calls back, so the cycle stops.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces
{
    using Integracoes = Jalritor.Integracoes;
    using Evvavex.Util;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.Integracoes.ECommerces.Entidades;
    using System;
    using System.Linq;
    using System.Web;

    public class RenovacaoToken
    {
        /// <summary>
        /// Shared by both methods and by the ConfiguracaoEcommerce they build, so every load and
        /// save goes through one context.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Uses the caller's context when one is given, so the changes join the caller's unit of
        /// work; otherwise it opens its own.
        /// </summary>
        public RenovacaoToken(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else

                _db = new DataBaseEntities();
        }

        public void GeraTokenEcommerce(int codECommerce, string codigoAutorizacao, TAB_ECommerce eCommerce)
        {
            // RemoveTokenExpirado passes the row it already loaded; otherwise the row is found by
            // key.
            if (eCommerce == null)
                eCommerce = _db.TAB_ECommerce.Find(codECommerce);

            ECommerceConfiguracao eCommerceConfiguracao = new ConfiguracaoEcommerce(codECommerce, _db).RetornaConfiguracao(codigoAutorizacao);

            try
            {
                eCommerceConfiguracao = Jalritor.Integracoes.ECommerces.ECommerces.GerarTokenAcesso(eCommerceConfiguracao);
            }
            catch (Exception ex)
            {
                // Only TrayCommerce and Mercado Livre errors are handled here; for any other type
                // the switch falls through, and the fields below are copied from the configuration
                // that RetornaConfiguracao returned.
                switch (eCommerceConfiguracao.Tipo)
                {
                    case Integracoes.ECommercesDelivery.Entidades.TipoECommerce.TrayCommerce:
                        // For TrayCommerce, a message containing this text, compared in lowercase,
                        // clears both access and refresh tokens instead of rethrowing, and the
                        // cleared row is left as saved.
                        if (!string.IsNullOrWhiteSpace(ex.Message) && ex.Message.ToLower().Contains("o thread estava sendo anulado"))
                            this.RemoveTokenExpirado(codECommerce, string.Empty, true); //Removido o token após o erro para evitar que erros recorrentes no janelão.
                        else
                            throw new Exception(ex.Message, ex);
                        return;
                    case Integracoes.ECommercesDelivery.Entidades.TipoECommerce.MercadoLivre:
                        throw new Exception(ex.Message, ex);
                }
            }

            // All token fields are copied whatever the row's type, so the row ends up holding what
            // the returned configuration carries for each platform.
            eCommerce.AccessTokenTrayCommerce = eCommerceConfiguracao.AccessTokenTrayCommerce;
            eCommerce.RefreshTokenTrayCommerce = eCommerceConfiguracao.RefreshTokenTrayCommerce;
            eCommerce.TokenNuvemShop = eCommerceConfiguracao.TokenNuvemShop;
            eCommerce.UserIDNuvemShop = eCommerceConfiguracao.UserIDNuvemShop;
            // For NuvemShop the stored authorization code is blanked once tokens are generated, so
            // the next RemoveTokenExpirado redirects for a new authorization instead of retrying.
            if (eCommerce.Tipo == Repositorio.ModelERP.TipoECommerce.NuvemShop)
                eCommerce.Code = "";
            eCommerce.AccessTokenMercadoLivre = eCommerceConfiguracao.AccessTokenMercadoLivre;
            eCommerce.RefreshTokenMercadoLivre = eCommerceConfiguracao.RefreshTokenMercadoLivre;
            eCommerce.AccessTokenHub2b = eCommerceConfiguracao.AccessTokenHub2b;
            eCommerce.RefreshTokenHub2b = eCommerceConfiguracao.RefreshTokenHub2b;

            eCommerce.Validar(Jalritor.Util.TipoDeValidacao.Alterar, _db);

            // Marking the entry Modified attaches the row if this context was not tracking it, and
            // makes SaveChanges update every column.
            _db.Entry(eCommerce).State = System.Data.Entity.EntityState.Modified;

            _db.SaveChanges();
        }

        /// <summary>
        /// Remove Token expirado e redireciona para página de validação em alguns casos.
        /// </summary>
        /// <param name="removeRefreshToken">Valor = 'true', significa que foi retorna no erro first_token_required</param>
        public void RemoveTokenExpirado(int codECommerce, string codigoAutorizacao, bool removeRefreshToken = false)
        {
            TAB_ECommerce eCommerce = _db.TAB_ECommerce.Find(codECommerce);

            // Refresh tokens are kept unless removeRefreshToken is true, so a later renewal can
            // still use them; NuvemShop has no refresh token and loses its token and user ID
            // together.
            switch (eCommerce.Tipo)
            {
                case Repositorio.ModelERP.TipoECommerce.TrayCommerce:
                    eCommerce.AccessTokenTrayCommerce = string.Empty;
                    if (removeRefreshToken) eCommerce.RefreshTokenTrayCommerce = string.Empty;
                    break;
                case Repositorio.ModelERP.TipoECommerce.NuvemShop:
                    eCommerce.TokenNuvemShop = string.Empty;
                    eCommerce.UserIDNuvemShop = null;
                    break;
                case Repositorio.ModelERP.TipoECommerce.MercadoLivre:
                    eCommerce.AccessTokenMercadoLivre = string.Empty;
                    if (removeRefreshToken) eCommerce.RefreshTokenMercadoLivre = string.Empty;
                    break;
            }

            eCommerce.Validar(Jalritor.Util.TipoDeValidacao.Alterar, _db);

            _db.Entry(eCommerce).State = System.Data.Entity.EntityState.Modified;

            _db.SaveChanges();
            // This runs only after the cleared tokens are saved, so the row is already blanked
            // whatever the redirect does to the request.
            switch (eCommerce.Tipo)
            {
                case Repositorio.ModelERP.TipoECommerce.NuvemShop:
                    if (string.IsNullOrWhiteSpace(eCommerce.Code))
                        HttpContext.Current.Response.Redirect($"{eCommerce.WebService}/admin/apps/{ConversorHelper.Int(eCommerce.ClientID)}/authorize");
                    else
                        this.GeraTokenEcommerce(codECommerce, codigoAutorizacao, eCommerce);
                    break;
                case Repositorio.ModelERP.TipoECommerce.MercadoLivre:
                    // With removeRefreshToken true both tokens are already empty and nothing more
                    // happens; otherwise a kept refresh token allows regeneration, and without one
                    // the user is sent to authorize the app again.
                    if (!removeRefreshToken)
                    {
                        if (!string.IsNullOrWhiteSpace(eCommerce.RefreshTokenMercadoLivre))
                            this.GeraTokenEcommerce(codECommerce, codigoAutorizacao, eCommerce);
                        else
                        {
                            //CASO NÃO TENHA O REFRESH_TOKEN, DESFAZ A AUTORIZACAO E FAZ UMA NOVA.
                            HttpContext.Current.Response.Redirect($"https://auth.mercadolivre.com.br/authorization?response_type=code&client_id={eCommerce.AppIDMercadoLivre}&redirect_uri={eCommerce.UrlRedirecionamentoMercadoLivre}");
                        }
                    }
                    break;
                case Repositorio.ModelERP.TipoECommerce.TrayCommerce:
                    // Like Mercado Livre, TrayCommerce stops with both tokens empty when
                    // removeRefreshToken is true.
                    if (!removeRefreshToken)
                        this.GeraTokenEcommerce(codECommerce, codigoAutorizacao, eCommerce);
                    break;
                // Every other type regenerates tokens at once.
                default:
                    this.GeraTokenEcommerce(codECommerce, codigoAutorizacao, eCommerce);
                    break;
            }
        }
    }
}
