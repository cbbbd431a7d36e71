// Resource class of Rec_XSD.resx (ResGen style): the schemas the provider validates its batch with.
namespace Jalritor.NFS_e.Equiplano_1_00.Schemas
{
    internal class Rec_XSD
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("Jalritor.NFS_e.Equiplano_1_00.Schemas.Rec_XSD", typeof(Rec_XSD).Assembly);
                return resourceMan;
            }
        }

        internal static string TiposEsnfs_v01
        {
            get { return ResourceManager.GetString("TiposEsnfs_v01"); }
        }

        internal static string esRecepcionarLoteRpsEnvio_v01
        {
            get { return ResourceManager.GetString("esRecepcionarLoteRpsEnvio_v01"); }
        }

        internal static string xmldsig_core_schema_v01
        {
            get { return ResourceManager.GetString("xmldsig_core_schema_v01"); }
        }
    }
}
