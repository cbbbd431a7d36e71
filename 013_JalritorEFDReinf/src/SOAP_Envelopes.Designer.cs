namespace Jalritor.EFDReinf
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
                    resourceMan = new global::System.Resources.ResourceManager("Jalritor.EFDReinf.SOAP_Envelopes", typeof(SOAP_Envelopes).Assembly);
                return resourceMan;
            }
        }

        internal static string SOAP_Eventos_EnvioLote => ResourceManager.GetString("SOAP_Eventos_EnvioLote");
    }
}
