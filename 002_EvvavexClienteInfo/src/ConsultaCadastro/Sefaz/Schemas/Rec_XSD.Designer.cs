namespace Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.Schemas
{
    /// <summary>
    ///   Resource class of the registration query schemas (Rec_XSD.resx), read by ValidarXmlHelper.
    /// </summary>
    internal class Rec_XSD
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                    resourceMan = new global::System.Resources.ResourceManager("Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.Schemas.Rec_XSD", typeof(Rec_XSD).Assembly);
                return resourceMan;
            }
        }

        internal static string consCad_v2_00 => ResourceManager.GetString("consCad_v2_00");
        internal static string leiauteConsultaCadastro_v2_00 => ResourceManager.GetString("leiauteConsultaCadastro_v2_00");
        internal static string tiposBasico_v1_03 => ResourceManager.GetString("tiposBasico_v1_03");
    }
}
