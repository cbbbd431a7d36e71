/*
 * Handles a mobile login: it checks the credentials, checks that the client's plan includes the
 * mobile module and that the user may use mobile, then reads a bearer key from the request
 * headers. An administrator whose key has no "#" part gets the list of active, mobile-enabled
 * users instead of a token. In every other case the key is tied to one token record per user. The
 * first login creates or fills that record, and later logins must present the same key unless the
 * check is skipped. Business-rule failures return 400 and other failures return 500, and both are
 * reported to the portal first.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Http;

using Evvavex.Util;

using Jalritor.Util.API;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.ApiControllers.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.AppPortal;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public class LoginMobileController : ApiController
    {
        public IHttpActionResult Post([FromBody]Login login)
        {
            bool temDeviceModel = false;
            // Declared outside the try so that the catch blocks can pass it to error reporting. It
            // is still null if login validation throws before the context is created.
            DataBaseEntities db = null;

            try {

                // --------------------------------------------------------

                var usuario             = ValidarUsuario.ValidarLogin(login.Usuario, login.Senha, "");
                var admPortal           = usuario.TipoDeUsuario == ValidarUsuarioSuporte.TipoDeUsuario.Administrator;
                var sessionUser         = new SessionUser(usuario);
                db                      = new DataBaseEntities();
                db.UsuarioAtivo         = db.TAB_Usuarios.Find(usuario.Cod);

                // --------------------------------------------------------
                if (!db.ConfGeral.PlanoAtivo(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.APIMobile))
                    throw new RegraDeNegocioException("Cliente sem permissão para utilizar o aplicativo Mobile! Entre em contato com o suporte.");

                // Administrators bypass the per-user mobile flag.
                if (!db.UsuarioAtivo.PermiteAcessoMobile && !admPortal)
                    throw new RegraDeNegocioException("Usuário sem permissão de acesso ao Mobile.");

                // --------------------------------------------------------

                LicencaHelper.Verificar(db);
                var keyBearer = new Jalritor.Util.API.Token().TokenBearer(Request.Headers);

                if (string.IsNullOrEmpty(keyBearer))
                    throw new Exception("Chave informada é inválida.");

                // Splitting on '#' yields exactly two pieces for a key such as "abc#15". The
                // second piece is the user code to act for.
                var dadosLogin = keyBearer.Split('#');

                keyBearer = RetornaChaveDispositivo(dadosLogin.FirstOrDefault());

                int? codUsuario;
                                
                if (dadosLogin.Count() == 2)
                {
                    // Only administrators may act for another user. For "abc#15" an administrator
                    // gets code 15, while anyone else keeps their own code.
                    if (admPortal)
                        codUsuario = dadosLogin[1].Int();
                    else
                        codUsuario = usuario.Cod;
                    temDeviceModel = true;
                }
                else
                    codUsuario = usuario.Cod;


                // An administrator whose key has no "#" receives a user list instead of a token,
                // so the token logic below is never reached.
                if (admPortal && !temDeviceModel) //Retorna os usuários existentes pra API de aprovação
                {
                    var retorno = db.TAB_Usuarios.Where(u => u.PermiteAcessoMobile && u.Ativo).Select(u => new { u.Cod, u.Descricao });

                    return Ok(retorno);
                }

                // --------------------------------------------------------
           
                var deviceModel = string.Empty;
                var chaveslicencamento = true;
                IEnumerable<string> listString;

                if (Request.Headers.TryGetValues("login_devicemodel", out listString))
                    deviceModel = listString.FirstOrDefault() ?? "";

                // A "validar_chave" header that reads false turns off the key-match check further
                // down. Without the header the check stays on.
                if (Request.Headers.TryGetValues("validar_chave", out listString))
                    chaveslicencamento = listString.FirstOrDefault().Bool();

                // Looks up the user's Mobile token record. If several exist, the first one is
                // used.
                var item = db.TAB_TokenAPI.Where(x => x.CodUsuarios == codUsuario 
                                                   && x.TipoAPI     == TipoAPI.Mobile).FirstOrDefault();

                // --------------------------------------------------------

                if (item == null)
                {
                    item = new TAB_TokenAPI
                    {
                        CodUsuarios         = codUsuario,
                        TipoAPI             = TipoAPI.Mobile,
                        Chave               = keyBearer,  
                        DispositivoVinculado = deviceModel                      
                    };

                    item.Validar(Util.TipoDeValidacao.Inserir, db, "APILoginMobile");

                    db.TAB_TokenAPI.Add(item);
                    db.SaveChanges();
                }
                else
                {
                    // An existing record with a blank key is claimed by this key and device.
                    if (string.IsNullOrWhiteSpace(item.Chave))
                    {
                        item.Chave = keyBearer;
                        item.DispositivoVinculado = deviceModel;
                        db.Entry(item).State = System.Data.Entity.EntityState.Modified;
                        db.SaveChanges();
                    }
                    else
                    {
                        // A different key is rejected only when checking is on, the configured
                        // serial differs from this fixed value, and the user is not an
                        // administrator.
                        if(chaveslicencamento && db.ConfGeral.Serial != "6604-11-1040-11560-1266-1266" && !admPortal)
                        {
                            if (item.Chave != keyBearer)
                                throw new RegraDeNegocioException("Usuário já está registrado com outra chave (Token API)");
                            
                        }
                    }
                }

                // Returns the stored token, not the key that was sent.
                return Ok(item.Token);
            }

            catch (RegraDeNegocioException ex)
            {
                new ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.Mobile);
                return BadRequest(Entidades.ErrosAPI.MontaRetorno(ex));
            }
            catch (HttpResponseException ex)
            {
                // HTTP response exceptions pass through without portal reporting.
                throw ex;
            }
            catch (Exception ex)
            {
                new ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.Mobile);
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Strips a leading 36-character GUID from the key. For example, a valid GUID followed by
        /// "XYZ" returns "XYZ". A key of exactly 36 characters, a key whose first 36 characters are
        /// not a GUID, or null is returned unchanged.
        /// </summary>
        private string RetornaChaveDispositivo(string chave)
        {
            if (chave?.Length>36 && Guid.TryParse(chave.Substring(0, 36), out Guid gTest))
                return chave.Substring(36);

            return chave;
        }
    }
}
