/*
 * Holds the OAuth token reply plus the two values needed to request it: the Basic credentials and
 * the password-grant form body. Transmissao uses all three when it authenticates.
 */
using Evvavex.Cryptography.Base64;
using Evvavex.Cryptography.Md5;
using Evvavex.Serialization.Json;


namespace Jalritor.NFS_e.Softplan_1_0.Serializacao
{
    public sealed class TokenAuthorization
    {
        public string access_token { get; set; } = string.Empty;

        public string refresh_token { get; set; } = string.Empty;

        public string expires_in { get; set; } = string.Empty;

        public string token_type { get; set; } = string.Empty;

        public string scope { get; set; } = string.Empty;

        public static TokenAuthorization Deserialize(string json) => JsonHelper.DeserializeObject<TokenAuthorization>(json);

        /// <summary>
        /// Produces the Base64 of "id:secret", which is the HTTP Basic credential format.
        /// </summary>
        public static string EncodeTokenBasic(string client_ID, string client_Secret) =>
            Base64Helper.Base64Encode(client_ID + ":" + client_Secret, null);

        public static string CredenciaisTokenBodyEnvio(string username, string password, 
                                                       string client_ID, string client_Secret)
        {
            // The password is sent as its MD5 hash in upper case, and every value is concatenated
            // as given.
            return "grant_type=password&username=" + username
                + "&password=" + Md5Helper.GenerateHash(password).ToUpper()
                + "&client_id=" + client_ID
                + "&client_secret=" + client_Secret;
        }
    }
}
