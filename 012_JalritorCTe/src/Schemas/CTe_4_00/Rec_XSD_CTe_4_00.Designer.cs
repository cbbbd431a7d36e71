namespace Jalritor.CT_e.Schemas.CTe_4_00
{
    /// <summary>
    ///   Resource class of the CT-e 4.00 layout schemas (Rec_XSD_CTe_4_00.resx), read by ValidarXml_4_00.
    /// </summary>
    internal class Rec_XSD_CTe_4_00
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                    resourceMan = new global::System.Resources.ResourceManager("Jalritor.CT_e.Schemas.CTe_4_00.Rec_XSD_CTe_4_00", typeof(Rec_XSD_CTe_4_00).Assembly);
                return resourceMan;
            }
        }

        internal static string cte_v4_00 => ResourceManager.GetString("cte_v4_00");
        internal static string cteOS_v4_00 => ResourceManager.GetString("cteOS_v4_00");
        internal static string cteTiposBasico_v4_00 => ResourceManager.GetString("cteTiposBasico_v4_00");
        internal static string tiposGeralCTe_v4_00 => ResourceManager.GetString("tiposGeralCTe_v4_00");
        internal static string xmldsig_core_schema_v1_01 => ResourceManager.GetString("xmldsig_core_schema_v1_01");
        internal static string cteModalRodoviario_v4_00 => ResourceManager.GetString("cteModalRodoviario_v4_00");
        internal static string cteModalRodoviarioOS_v4_00 => ResourceManager.GetString("cteModalRodoviarioOS_v4_00");
        internal static string eventoCTe_v4_00 => ResourceManager.GetString("eventoCTe_v4_00");
        internal static string eventoCTeTiposBasico_v4_00 => ResourceManager.GetString("eventoCTeTiposBasico_v4_00");
        internal static string evCancCTe_v4_00 => ResourceManager.GetString("evCancCTe_v4_00");
        internal static string consSitCTe_v4_00 => ResourceManager.GetString("consSitCTe_v4_00");
        internal static string consSitCTeTiposBasico_v4_00 => ResourceManager.GetString("consSitCTeTiposBasico_v4_00");
        internal static string consStatServCTe_v4_00 => ResourceManager.GetString("consStatServCTe_v4_00");
        internal static string consStatServTiposBasico_v4_00 => ResourceManager.GetString("consStatServTiposBasico_v4_00");
    }
}
