/*
 * Builds AES-encrypted tokens as '#'-separated text and reads them back into a UsuarioApi. Each
 * generator writes a prefix (P, PS, L, C or T) and the caller's fields. Every prefix except T also
 * gets the current time and a D{day digit}M{month digit} suffix before AesHelper.EncryptText.
 * ValidarToken decrypts the token, splits it on '#', picks the layout from the prefix and field
 * count, and sends L and C tokens through ValidaDadosToken to check the time and suffix against
 * the clock. ValidarTokenOld only strips Base64 layers before calling ValidarToken.
 */
#region [ using ]
using Evvavex.Cryptography.Aes;
using Evvavex.Util;
using System;
using System.Linq;
using System.Security.Authentication;

#endregion

namespace Jalritor.Util.API
{
    public class TokenInterno
    {
        #region [ Propriedades ]

        /// <summary>
        /// Shared rejection message; the suffixes 1, 2, 3, 6 and 8 tell which check failed.
        /// </summary>
        private const string MensagemNaoAutorizado = "Acesso não autorizado";

        private int GetDia
        {
            // Last digit of the zero-padded day: day 7 gives "07" and then "7", and day 23 gives
            // "3". GetMes does the same for the month.
            get { return DateTime.Now.Day.ToString("00").Substring(1).Int(); }
        }

        private int GetMes
        {
            get { return DateTime.Now.Month.ToString("00").Substring(1).Int(); }
        }

        private string GetDataAtual
        {
            get { return string.Format("{0:dd/MM/yyyy HH:mm:ss}", DateTime.Now); }
        }

        #endregion

        #region [ Métodos ]

        /// <summary>
        /// Gerar Token Criptografado.
        /// </summary>
        public string GerarTokenPortal(int CodigoCliente)
        {
            // A client code of 0 gives the PS prefix and any other code gives P. ValidarToken has
            // no branch for either prefix.
            if (CodigoCliente == 0)
                return AesHelper.EncryptText(string.Format("PS#{0}#{1}#D{2}M{3}", CodigoCliente, GetDataAtual, GetDia, GetMes));
            else
                return AesHelper.EncryptText(string.Format("P#{0}#{1}#D{2}M{3}", CodigoCliente, GetDataAtual, GetDia, GetMes));
        }

        public string GerarToken(string LoginUsuario, string SenhaUsuario)
        {
            // This splits into seven fields. A '#' inside the login or password adds fields, and
            // the count check then rejects the token.
            return AesHelper.EncryptText(string.Format("L#{0}#S#{1}#D#{2}#D{3}M{4}", LoginUsuario, SenhaUsuario, GetDataAtual, GetDia, GetMes));
        }

        public string GerarToken(string LoginUsuario, string SenhaUsuario, int CodigoCliente)
        {
            return AesHelper.EncryptText(string.Format("C#{0}#L#{1}#S#{2}#D#{3}#D{4}M{5}", CodigoCliente, LoginUsuario, SenhaUsuario, GetDataAtual, GetDia, GetMes));
        }

        public string GerarTokenTemp(string LoginUsuario, string SenhaUsuario, DateTime? dataExpiracao = null)
        {
            if (!dataExpiracao.HasValue)
                dataExpiracao = DateTime.Now.AddMinutes(10);
            // T tokens carry no suffix. Validation only compares the fourth field with the current
            // time.
            return AesHelper.EncryptText(string.Format("T#{0}#{1}#{2}", LoginUsuario, SenhaUsuario, dataExpiracao.ToString().DataHora()));
        }

        /// <summary>
        /// Este método foi substituído pela função ValidarToken()
        /// </summary>
        [Obsolete("Utilizar a função ValidarToken()")]
        public Entidades.UsuarioApi ValidarTokenOld(string token)
        {
            // The decoded ASCII text may hold a "Basic:" marker. If it does, the marker is removed
            // and the rest is decoded again before going to ValidarToken.
            var asd = Convert.FromBase64String(token);
            token = System.Text.Encoding.ASCII.GetString(asd);
            if (token.Contains("Basic:"))
            {
                token = token.Replace("Basic:", "").Trim();
                asd = Convert.FromBase64String(token);
                token = System.Text.Encoding.ASCII.GetString(asd);
            }

            return ValidarToken(token);
        }

        public Entidades.UsuarioApi ValidarToken(string token)
        {
            try
            {
                if (string.IsNullOrEmpty(token)) throw new AuthenticationException(MensagemNaoAutorizado);

                token = AesHelper.DecryptText(token);
                var asd = token.Split('#');

                if (asd.Count() >= 3)
                {
                    if (asd[0].Equals("T"))
                    {
                        // T#{LoginUsuario}#{SenhaUsuario}#{dataExpiracao}
                        if (asd.Count() != 4)
                            throw new AuthenticationException(MensagemNaoAutorizado);
                        var usuarioTemp = new Entidades.UsuarioApi();

                        usuarioTemp.Login = asd[1];
                        usuarioTemp.Senha = asd[2];

                        // Any time earlier than now rejects the token, but a time exactly equal to
                        // now still passes.
                        var dataExpiracao = asd[3].Date();
                        if (dataExpiracao < DateTime.Now)
                            throw new AuthenticationException(MensagemNaoAutorizado);

                        return usuarioTemp;
                    }
                    else if (asd[0].Equals("L") && asd[2].Equals("S"))
                    {
                        // L#{login}#S#{senha}#D#{data}#D{dia}M{mes}
                        if (asd.Count() != 7)
                            throw new Exception(string.Format("{0} 1", MensagemNaoAutorizado));
                        var AjNegocios = new Entidades.UsuarioApi();

                        AjNegocios.Login = asd[1];
                        // Indexes 2 and 4 hold the S and D markers, so the password is at 3 and
                        // the time at 5.
                        AjNegocios.Senha = asd[3];
                        var Data = asd[5].Date();

                        var SenhaGerada = asd[6];

                        // ValidaDadosToken throws on a bad time or suffix, so the return is
                        // reached only when both checks pass.
                        ValidaDadosToken(Data, SenhaGerada);
                        return AjNegocios;
                    }
                }

                if (asd.Count() >= 5)
                {
                    if (asd[0].Equals("C") && (asd[2].Equals("L") && asd[4].Equals("S")))
                    {
                        // C#{CodigoCliente}#L#{login}#S#{senha}#D#{data}#D{dia}M{mes}
                        if (asd.Count() != 9)
                            throw new Exception(string.Format("{0} 2", MensagemNaoAutorizado));
                        var AjNegocios = new Entidades.UsuarioApi();

                        // The client code comes first, so login, password, time and suffix move to
                        // indexes 3, 5, 7 and 8.
                        AjNegocios.CodigoCliente = asd[1].Int();

                        AjNegocios.Login = asd[3];
                        AjNegocios.Senha = asd[5];
                        var Data = asd[7].Date();

                        var SenhaGerada = asd[8];

                        ValidaDadosToken(Data, SenhaGerada);

                        return AjNegocios;
                    }
                }

                // Tokens that match no layout, such as P or PS tokens, end here with suffix 8.
                throw new Exception(string.Format("{0} 8", MensagemNaoAutorizado));
            }
            catch (AuthenticationException ex)
            {
                // Keeps the AuthenticationException type, so callers can tell empty or T-token
                // failures apart from the plain Exception raised for L and C tokens.
                throw new AuthenticationException(ex.Message, ex.InnerException);
            }
            catch (Exception ex)
            {
                // Other failures, such as those from DecryptText or the field conversions, are
                // wrapped in a plain Exception that keeps the message.
                throw new Exception(ex.Message, ex);
            }
        }

        private void ValidaDadosToken(DateTime Data, string Senha)
        {
            var Hoje = DateTime.Now;
            // The two-hour window applies only when Data() differs. A token made at 23:30 and
            // checked at 00:45 passes, while one made at 21:00 fails with suffix 3.
            if (Data.Data() != Hoje.Data())
            {
                if (Data < Hoje.AddHours(-2) || Data > Hoje.AddHours(2))
                {
                    throw new Exception(string.Format("{0} 3", MensagemNaoAutorizado));
                }
            }

            // Rebuilds the suffix from today's date using the same last-digit rule, so 23 March
            // gives D3M3. The token's suffix is upper-cased before the comparison.
            var SenhaGerada = string.Format("D{0}M{1}",
                                Hoje.Day.ToString().PadLeft(2, '0').Substring(1, 1),
                                Hoje.Month.ToString().PadLeft(2, '0').Substring(1, 1));
            if (!Senha.ToUpper().Equals(SenhaGerada))
            {
                throw new Exception(string.Format("{0} 6", MensagemNaoAutorizado));
            }
        }

        #endregion
    }
}
