/*
 * Deletes one scale camera by key after the entity's Excluir validation and saves at once, using
 * the given context or a newly created one. It raises RegraDeNegocioException when the camera does
 * not exist.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos.Balancas.Cameras
{
    public sealed class ExcluirCamera
    {
        private readonly DataBaseEntities _db;

        public ExcluirCamera(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int codCamera)
        {
            try
            {
                var camera = _db.TAB_GraosBalancaCameras.Find(codCamera);

                if (camera == null)
                    throw new RegraDeNegocioException("Câmera não encontrada.");

                camera.Validar(TipoDeValidacao.Excluir, _db);

                _db.TAB_GraosBalancaCameras.Remove(camera);
                _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business exceptions are rewrapped, keeping the same message and the
                // original as the inner exception; other exceptions propagate unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
