/*
 * Session data from the SIGEN login, passed to SIGENHelper.RetornaParameterHeader for each note
 * request.
 */
namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Login.Model
{
    internal class LoginResponse
    {
        public string SessionID { get; set; }
        public string UserAuth { get; set; }
    }
}
