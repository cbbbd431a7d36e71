namespace Jalritor.Integracoes.Bancos.Bradesco.Model
{
   /// <summary>
   /// JSON Web Token header, with lowercase property names that serialize as the standard header
   /// keys.
   /// </summary>
   public  class HeaderJWT
    {
        /// <summary>
        /// Código de criptografia
        /// Validação jwt
        /// </summary>
        public string alg { get; set; }
        /// <summary>
        /// Tipo de token
        /// Validação jwt
        /// </summary>
        public string typ { get; set; }
    }
}
