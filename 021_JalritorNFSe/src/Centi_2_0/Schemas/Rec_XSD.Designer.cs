// Resource class of Rec_XSD.resx (ResGen style): the schemas the provider validates its requests with.
namespace Jalritor.NFS_e.Centi_2_0.Schemas
{
    internal class Rec_XSD
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("Jalritor.NFS_e.Centi_2_0.Schemas.Rec_XSD", typeof(Rec_XSD).Assembly);
                return resourceMan;
            }
        }

        internal static string nfse_v2_04
        {
            get { return ResourceManager.GetString("nfse_v2_04"); }
        }

        internal static string xmldsig_core_schema20020212
        {
            get { return ResourceManager.GetString("xmldsig_core_schema20020212"); }
        }

    }
}
