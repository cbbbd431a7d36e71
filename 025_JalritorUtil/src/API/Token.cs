/*
 * Builds '#'-separated token strings that carry login, password, client code, a timestamp and a
 * day/month check suffix. EncryptToken encrypts a token with CriptografiaHelper and wraps it in
 * base64. ValidarToken reverses this: DecryptToken strips the base64 layer or layers through
 * TokenBasic and then decrypts. The text is split on '#', and the field markers pick the T, L or C
 * layout. The fields fill a UsuarioApi, and freshness is checked either against the T expiry or
 * through ValidaDadosToken.
 */
using Jalritor.Util.API.Entidades;
using System;
using System.Linq;
using System.Net.Http.Headers;
using System.Security.Authentication;

namespace Jalritor.Util.API
{
    public class Token
    {
        private const string MensagemNaoAutorizado = "Acesso não autorizado";

        /// <summary>
        /// Last digit of today's day: day 7 formats as "07" and Substring(1) gives "7", while day
        /// 23 gives "3".
        /// </summary>
        private int GetDia { get { return ConversorHelper.Int(DateTime.Now.Day.ToString("00").Substring(1)); } }
        /// <summary>
        /// Last digit of the month by the same rule: month 12 gives 2 and month 3 gives 3.
        /// </summary>
        private int GetMes { get { return ConversorHelper.Int(DateTime.Now.Month.ToString("00").Substring(1)); } }
        private string GetDataAtual
        {
            get
            {
                return string.Format("{0:dd/MM/yyyy HH:mm:ss}", DateTime.Now);
            }
        }
        /// <summary>
        /// Client code 0 gets the prefix "PS" and any other code gets "P". On day 17 of month 3,
        /// the token ends in "D7M3".
        /// </summary>
        public string GerarTokenPortal(int CodigoCliente)
        {
            if (CodigoCliente == 0)
                return string.Format("PS#{0}#{1}#D{2}M{3}",CodigoCliente, GetDataAtual, GetDia, GetMes);
            else
                return string.Format("P#{0}#{1}#D{2}M{3}",CodigoCliente, GetDataAtual, GetDia, GetMes);
        }
        /// <summary>
        /// Gives seven fields, the count ValidarToken requires for the L layout. A '#' inside the
        /// login or password adds fields, and validation then rejects the token.
        /// </summary>
        public string GerarToken(string LoginUsuario, string SenhaUsuario)
        {
            return string.Format("L#{0}#S#{1}#D#{2}#D{3}M{4}", LoginUsuario, SenhaUsuario, GetDataAtual, GetDia, GetMes);
        }

        /// <summary>
        /// Prefixing "C#code#" to the L token gives the nine fields that ValidarToken checks as the
        /// C layout.
        /// </summary>
        public string GerarToken(string LoginUsuario, string SenhaUsuario, int CodigoCliente)
        {
            string _token = GerarToken(LoginUsuario, SenhaUsuario);

            return string.Format("C#{0}#{1}", CodigoCliente, _token);
        }

        /// <summary>
        /// Without an expiry, the token expires ten minutes from now. ValidarToken rejects a T
        /// token once this moment has passed.
        /// </summary>
        public string GerarTokenTemp(string LoginUsuario, string SenhaUsuario, DateTime? dataExpiracao = null)
        {
            if (!dataExpiracao.HasValue)
                dataExpiracao = DateTime.Now.AddMinutes(10);

            return string.Format("T#{0}#{1}#{2}", LoginUsuario, SenhaUsuario,
                FormatHelper.DataHora(dataExpiracao.ToString()));
        }

        /// <summary>
        /// Metodo que Embaralha e Criptografa o Token, para o Token não ficar visível para nosso WS.
        /// </summary>
        /// <param name="token"> Token Autenticação </param>        
        public string EncryptToken(string token)
        {
            token = CriptografiaHelper.EncryptText(token);
            // Encoding.ASCII turns any non-ASCII character of the encrypted text into '?'.
            var tokenByte = System.Text.Encoding.ASCII.GetBytes(token);
            
            return Convert.ToBase64String(tokenByte);
        }

        /// <summary>
        ///  Metodo que Desembaralha e Desencriptografa o Token, para poder Decodificar formatar os dados da Autenticação do Token.
        /// </summary>
        /// <param name="token"> Token Autenticação </param>       
        private string DecryptToken(string token)
        {           
            // Removes the base64 layer or layers added by EncryptToken before the text reaches
            // CriptografiaHelper.DecryptText.
            token = this.TokenBasic(token);
            return CriptografiaHelper.DecryptText(token);
        }

        public string TokenBearer(HttpRequestHeaders httpRequestHeaders)
        {           
            // The scheme is compared case-insensitively through ToLower, and any scheme other than
            // bearer yields an empty string.
            if(httpRequestHeaders.Authorization.Scheme.ToLower().Equals("bearer"))
                return httpRequestHeaders.Authorization.Parameter;
            else
                return string.Empty;
        }

        public string TokenBasic(HttpRequestHeaders httpRequestHeaders)
        {
            return TokenBasic(httpRequestHeaders.Authorization.Parameter);
        }

        /// <summary>
        /// If the first base64 decode yields text containing "Basic:", every occurrence of that
        /// marker is removed and the rest is base64-decoded a second time.
        /// </summary>
        public string TokenBasic(string token)
        {
            var byteToken = Convert.FromBase64String(token);
            token = System.Text.Encoding.ASCII.GetString(byteToken);

            if (token.Contains("Basic:"))
            {                
                token = token.Replace("Basic:", "").Trim();
                byteToken = Convert.FromBase64String(token);
                token = System.Text.Encoding.ASCII.GetString(byteToken);
            }
            return token;
        }

        /// <summary>
        ///  Metodo que Faz todos processamentos do Token e retorna o Usuario Api.
        /// </summary>
        /// <param name="token"> Token Autenticação </param>        
        public UsuarioApi ValidarToken(string token)
        {
            try
            {
                token = this.DecryptToken(token);
                string[] authToken = token.Split('#');
                UsuarioApi _UsuarioApi = null;

                // The T and L branches run only when there are at least three fields, so reading
                // index 2 cannot go out of range.
                if (authToken.Count() >= 3)
                {
                    //T#Login#Senha#Data  ---------------------
                    if (authToken[0].Equals("T"))
                    {
                        // A T token must have exactly four fields. Any other count, like a past
                        // expiry, raises AuthenticationException.
                        if (authToken.Count() != 4)
                            throw new AuthenticationException(MensagemNaoAutorizado);

                        _UsuarioApi = new UsuarioApi();
                        _UsuarioApi.Login = authToken[1];
                        _UsuarioApi.Senha = authToken[2];

                        DateTime dataExpiracao = ConversorHelper.Data(authToken[3]);

                        if(dataExpiracao < DateTime.Now)
                            throw new AuthenticationException(MensagemNaoAutorizado);
                    }
                    //L#Login#S#Senha#D#Data#DxMY  --------------- 
                    else if (authToken[0].Equals("L") && authToken[2].Equals("S"))
                    {
                        // Each rejection appends a distinct number to the message, which shows
                        // which check failed.
                        if (authToken.Count() != 7)
                            throw new Exception(MensagemNaoAutorizado + " 1");

                        _UsuarioApi = new UsuarioApi();
                        _UsuarioApi.Login = authToken[1];
                        _UsuarioApi.Senha = authToken[3];

                        DateTime dataSend = ConversorHelper.Data(authToken[5]);
                        string tokenSend = authToken[6];


                        // Unlike the T layout, the L and C layouts are checked against the current
                        // clock by ValidaDadosToken instead of carrying an expiry.
                        this.ValidaDadosToken(dataSend, tokenSend);
                    }
                }

                //C#CodCliente#L#Login#S#Senha#D#Data#DxMY  --------------- 
                if (authToken.Count() >= 5)
                {
                    // Runs independently of the block above. A C token starts with "C", so it
                    // never matches T or L, and five or more fields make index 4 readable.
                    if (authToken[0].Equals("C") && authToken[2].Equals("L") && authToken[4].Equals("S"))
                    {
                        if (authToken.Count() != 9)
                            throw new Exception(MensagemNaoAutorizado + " 2");

                        _UsuarioApi = new UsuarioApi();
                        _UsuarioApi.CodigoCliente = ConversorHelper.Int(authToken[1]);
                        _UsuarioApi.Login = authToken[3];
                        _UsuarioApi.Senha = authToken[5];

                        DateTime dataSend = ConversorHelper.Data(authToken[7]);
                        string tokenSend = authToken[8];

                        this.ValidaDadosToken(dataSend, tokenSend);
                    }
                }

                // Any text that matches no layout ends here.
                if (_UsuarioApi == null)
                    throw new Exception(MensagemNaoAutorizado + " 8");

                return _UsuarioApi;
            }
            catch (AuthenticationException aex)
            {
                // AuthenticationException keeps its type, so callers can tell T-token rejections
                // apart from other failures, which are wrapped in plain Exception.
                throw new AuthenticationException(aex.Message, aex.InnerException);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
        }

        /// <summary>
        /// If the date differs, the hour differs, or the minute differs, the token time must be
        /// within two hours, two hours or ten minutes of now respectively. A token at 12:05 checked
        /// at 13:00 passes the hour check but fails the minute one. One at 12:00 checked at 13:00
        /// passes, because the minutes match.
        /// </summary>
        private void ValidaDadosToken(DateTime Data, string Senha)
        {
            //(1)Validar Data Login Reconectar
            //(2)Validar Dia
            //(3)Validar Mês
            DateTime dataAtual = DateTime.Now;
            if (FormatHelper.Data(Data) != FormatHelper.Data(dataAtual))
            {
                if (Data < dataAtual.AddHours(-2) || Data > dataAtual.AddHours(2))
                {
                    throw new Exception(MensagemNaoAutorizado + " 3");
                }
            }
            if (dataAtual.Hour != Data.Hour)
            {
                if (Data < dataAtual.AddHours(-2) || Data > dataAtual.AddHours(2))
                {
                    throw new Exception(MensagemNaoAutorizado + " 4");
                }
            }
            if (dataAtual.Minute != Data.Minute)
            {
                if (Data < dataAtual.AddMinutes(-10) || Data > dataAtual.AddMinutes(10))
                {
                    throw new Exception(MensagemNaoAutorizado + " 5");
                }
            }
            // Expected suffix from today's date, so day 9 of month 3 gives "D9M3". It uses the
            // current day and month, not the token's.
            string _comparar = string.Format("D{0}M{1}",
                dataAtual.Day.ToString().PadLeft(2, '0').Substring(1, 1),
                dataAtual.Month.ToString().PadLeft(2, '0').Substring(1, 1));
            if (!Senha.ToUpper().Equals(_comparar))
            {
                throw new Exception(MensagemNaoAutorizado + " 6");
            }
        }
    }
}
