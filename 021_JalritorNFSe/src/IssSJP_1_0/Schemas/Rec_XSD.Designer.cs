// Resource class of Rec_XSD.resx (ResGen style): the schemas the provider validates its batch with.
namespace Jalritor.NFS_e.IssSJP_1_0.Schemas
{
    internal class Rec_XSD
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("Jalritor.NFS_e.IssSJP_1_0.Schemas.Rec_XSD", typeof(Rec_XSD).Assembly);
                return resourceMan;
            }
        }

        internal static string servico_enviar_lote_rps_envio_v03
        {
            get { return ResourceManager.GetString("servico_enviar_lote_rps_envio_v03"); }
        }

        internal static string tipos_v03
        {
            get { return ResourceManager.GetString("tipos_v03"); }
        }

        internal static string xmldsig_core_schema20020212_v03
        {
            get { return ResourceManager.GetString("xmldsig_core_schema20020212_v03"); }
        }
    }
}
