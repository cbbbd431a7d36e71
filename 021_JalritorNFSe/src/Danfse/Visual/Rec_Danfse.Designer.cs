// Resource class of Rec_Danfse.resx (ResGen style): the report definitions the DANFSe renders.
namespace Jalritor.NFS_e.Danfse.Visual
{
    internal class Rec_Danfse
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("Jalritor.NFS_e.Danfse.Visual.Rec_Danfse", typeof(Rec_Danfse).Assembly);
                return resourceMan;
            }
        }

        internal static byte[] Danfse
        {
            get { return (byte[])ResourceManager.GetObject("Danfse"); }
        }

        internal static byte[] Danfse_RPS
        {
            get { return (byte[])ResourceManager.GetObject("Danfse_RPS"); }
        }

        internal static byte[] Danfse_Itens_Sub
        {
            get { return (byte[])ResourceManager.GetObject("Danfse_Itens_Sub"); }
        }
    }
}
