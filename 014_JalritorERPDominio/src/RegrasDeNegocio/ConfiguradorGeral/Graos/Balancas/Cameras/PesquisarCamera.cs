/*
 * Loads one scale camera by key, using the given context or a newly created one, and raises
 * RegraDeNegocioException "Câmera não encontrada." when none exists. Business exceptions are
 * rethrown wrapped with the same message, and other errors pass through.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos.Balancas.Cameras
{
    public sealed class PesquisarCamera
    {
        private readonly DataBaseEntities _db;

        public PesquisarCamera(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public TAB_GraosBalancaCameras Pesquisar(int codCamera)
        {
            try
            {
                var camera = _db.TAB_GraosBalancaCameras.Find(codCamera);

                if (camera == null)
                    throw new RegraDeNegocioException("Câmera não encontrada.");

                return camera;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
