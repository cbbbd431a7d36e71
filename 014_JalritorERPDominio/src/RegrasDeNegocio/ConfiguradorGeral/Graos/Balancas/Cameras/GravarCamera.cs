/*
 * Inserts or updates a scale camera from an MV_Camera. A positive Cod loads the stored row and
 * validates it as an edit; otherwise a new entity is validated as an insert. The changes are
 * attached to the context and saved only when persisteEntidade is true, so a caller sharing the
 * context can commit several changes in one SaveChanges.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos.Balancas.Cameras.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos.Balancas.Cameras
{
    public sealed class GravarCamera
    {
        private readonly DataBaseEntities _db;
        private TipoDeValidacao _tipoDeValidacao;

        public GravarCamera(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
            _tipoDeValidacao = TipoDeValidacao.Inserir;
        }

        public TAB_GraosBalancaCameras Gravar(MV_Camera mvCamera, bool persisteEntidade = false)
        {
            try
            {
                var camera = new TAB_GraosBalancaCameras();
                // The validation type is reset on each call so a reused instance does not keep
                // Editar from an earlier update.
                _tipoDeValidacao = TipoDeValidacao.Inserir;

                if (mvCamera.Cod > 0)
                {
                    camera = _db.TAB_GraosBalancaCameras.Find(mvCamera.Cod);

                    if (camera == null)
                        throw new RegraDeNegocioException("Câmera não encontrada.");

                    _tipoDeValidacao = TipoDeValidacao.Editar;
                }

                camera.Cod = mvCamera.Cod;
                camera.Descricao = mvCamera.Descricao;
                camera.TipoIntegracaoCamera = mvCamera.TipoIntegracaoCamera;
                camera.MomentoCaptura = mvCamera.MomentoCaptura;
                camera.Endereco = mvCamera.Endereco;
                camera.Usuario = mvCamera.Usuario;
                camera.Senha = mvCamera.Senha;
                camera.CodGraosBalanca = mvCamera.CodGraosBalanca;

                camera.Validar(_tipoDeValidacao, _db);

                if (mvCamera.Cod > 0)
                {
                    // Marking the entry Modified makes every mapped column of the row part of the
                    // update.
                    _db.Entry(camera).State = EntityState.Modified;
                }
                else
                {
                    _db.TAB_GraosBalancaCameras.Add(camera);
                }

                if (persisteEntidade)
                    _db.SaveChanges();

                // Without a save, the returned entity is only tracked by the context and nothing
                // reaches the database.
                return camera;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
