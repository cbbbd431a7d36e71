namespace Evvavex.ClienteInfo.ConsultaCadastro.Sefaz
{
    /// <summary>
    ///   Resource class of the SOAP envelope templates (SOAP_Envelopes.resx).
    /// </summary>
    internal class SOAP_Envelopes
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                    resourceMan = new global::System.Resources.ResourceManager("Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.SOAP_Envelopes", typeof(SOAP_Envelopes).Assembly);
                return resourceMan;
            }
        }

        internal static string SOAP_ConsultaCadastro => ResourceManager.GetString("SOAP_ConsultaCadastro");
    }
}
