/*
 * Saves romaneio camera images as TAB_RomaneiosImagens rows through one shared context.
 * GravarImagemUsuario stores freshly captured images with their bytes in the row and the session
 * user as owner, reusing the row of the same camera and image type when one exists.
 * GravarImagemRomaneio later takes rows still holding bytes and assigns them to a romaneio. When
 * such a row has an owner, a positive romaneio code and bytes, GravarImagem writes the bytes to
 * the client's romaneio folder and clears them from the row. Both public methods queue their
 * changes and call SaveChanges only while handling their last item.
 */
using AtualizacaoDataBase.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio.Imagens.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio.Imagens
{
    public sealed class GravarRomaneioImagens
    {
        /// <summary>
        /// Rows added or modified by GravarImagem stay pending in this context until a call with
        /// persisteEntidade true saves them.
        /// </summary>
        private readonly DataBaseEntities _db;

        /// <summary>
        /// Validation mode handed to Validar; GravarImagem sets it to Alteracao when it loads a
        /// stored row.
        /// </summary>
        private TipoDeValidacao _tipoDeValidacao;

        /// <summary>
        /// A caller can pass its own context to share one unit of work; with null a new
        /// DataBaseEntities is created.
        /// </summary>
        public GravarRomaneioImagens(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Maps one MV_RomaneioImagem onto a new or stored row, validates it and queues it in _db;
        /// persisteEntidade true also saves everything queued so far.
        /// </summary>
        private void GravarImagem(MV_RomaneioImagem mvRomaneioImagens, bool persisteEntidade = false)
        {
            try
            {
                var entidade = new TAB_RomaneiosImagens();

                // A positive Cod selects an update of a stored row; zero or less builds a new row.
                if (mvRomaneioImagens.Cod > 0)
                {
                    entidade = _db.TAB_RomaneiosImagens.Find(mvRomaneioImagens.Cod);

                    if (entidade == null)
                        throw new RegraDeNegocioException("Não foi encontrado uma imagem para o romaneio.");

                    _tipoDeValidacao = TipoDeValidacao.Alteracao;
                }
                else
                {
                    // Only new rows get a file name, such as IMG_ followed by the type description
                    // and a new Guid with .jpg; updates keep the stored name.
                    entidade.NomeArquivo = $"IMG_{EnumHelper.RetornaDescricaoDoEnumerado(mvRomaneioImagens.TipoImagemRomaneio, true)}_{Guid.NewGuid()}.jpg";
                    entidade.Data = mvRomaneioImagens.DataTemporaria ?? DateTime.Now;
                }

                entidade.TipoImagemRomaneio = mvRomaneioImagens.TipoImagemRomaneio;
                entidade.CodGraosBalancaCameras = mvRomaneioImagens.CodGraosBalancaCameras;

                // CodRomaneio is nullable, so null fails this test and a romaneio already set on
                // the row is left unchanged.
                if (mvRomaneioImagens.CodRomaneio > 0)
                {
                    entidade.CodRomaneio = mvRomaneioImagens.CodRomaneio;
                }

                //Se imagem veio de pendência, grava imagem no disco.
                if (mvRomaneioImagens.CodUsuario > 0 && mvRomaneioImagens.CodRomaneio > 0 && mvRomaneioImagens.ImagemBytes != null)
                {
                    // The row's current bytes are written under the client's romaneio folder with
                    // the row's file name, then cleared so the row only keeps the file reference.
                    var pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);

                    var pastaImagemRomaneio = pathCliente.RomaneiosFolder(entidade.CodRomaneio.GetValueOrDefault());

                    ArquivosHelper.SalvarArquivo(entidade.ImagemBytes, pastaImagemRomaneio, entidade.NomeArquivo, "", false, "");

                    entidade.CodUsuarios = null;

                    entidade.ImagemBytes = null;

                    entidade.Data = mvRomaneioImagens.DataTemporaria ?? DateTime.Now;

                    entidade.DataTemporaria = null;
                }
                else
                {
                    // Otherwise the image stays pending: the bytes stay in the row, owned by the
                    // session user, with the capture time in DataTemporaria.
                    entidade.DataTemporaria = mvRomaneioImagens.DataTemporaria;

                    entidade.CodUsuarios = _db.SessionUser.Cod;

                    entidade.ImagemBytes = mvRomaneioImagens.ImagemBytes;
                }

                //Valida
                entidade.Validar(_tipoDeValidacao, _db);

                // Rows loaded by Find are already tracked; marking them Modified makes SaveChanges
                // update every column.
                if (mvRomaneioImagens.Cod > 0)
                    _db.Entry(entidade).State = EntityState.Modified;
                else
                    _db.TAB_RomaneiosImagens.Add(entidade);

                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException rEx)
            {
                // Both catch blocks rethrow as RegraDeNegocioException with the same message and
                // the original exception as inner exception.
                throw new RegraDeNegocioException(rEx.Message, rEx);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Assigns pending images, meaning rows that still hold bytes, to romaneio codRomaneio,
        /// choosing which rows by editRomaneio.
        /// </summary>
        public void GravarImagemRomaneio(int codRomaneio, bool editRomaneio)
        {
            try
            {
                // Does nothing when the Instantaneas module is not active in the plan.
                if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.Instantaneas))
                    return;

                // Oldest Data first, so the save happens while the newest row is handled.
                var imagensAssociadas = _db.TAB_RomaneiosImagens.Where(ri => ri.ImagemBytes != null).OrderBy(ri => ri.Data);

                var imagensRomaneio = imagensAssociadas
                    .Select(ri => new
                    {
                        ri.Cod,
                        ri.CodGraosBalancaCameras,
                        ri.CodRomaneio,
                        ri.CodUsuarios,
                        ri.Data,
                        ri.DataTemporaria,
                        ri.TipoImagemRomaneio,
                        ri.ImagemBytes
                    }).AsNoTracking().AsQueryable();

                //Edicao apenas do romaneio.
                if (editRomaneio)
                    imagensRomaneio = imagensRomaneio.Where(x => x.CodRomaneio == codRomaneio);
                //Imagens capturada fora de uma edição passando o código como 0.
                else
                    imagensRomaneio = imagensRomaneio.Where(x => x.CodUsuarios == _db.SessionUser.Cod && (x.CodRomaneio ?? 0) == 0);

                //Para grava a última imagem.
                var imagensRomaneioLista = imagensRomaneio.ToList();

                // With rows 5, 7 and 9 in Data order, each is queued and only the call for 9
                // passes true, so one SaveChanges covers all three; an empty list skips the loop
                // and this null is never read.
                var ultimaImagemRomaneio = imagensRomaneioLista.LastOrDefault();

                // One instance is reused; every field GravarImagem reads is reassigned on each
                // pass.
                var mvRomaneioImagens = new MV_RomaneioImagem();

                foreach (var imagemRomaneio in imagensRomaneioLista)
                {
                    mvRomaneioImagens.Cod = imagemRomaneio.Cod;

                    //Seta novo RomaneioCod
                    mvRomaneioImagens.CodRomaneio = codRomaneio;

                    // The owner comes from the row, so a positive owner with a positive
                    // codRomaneio and bytes sends GravarImagem into the disk-write branch.
                    mvRomaneioImagens.CodUsuario = imagemRomaneio.CodUsuarios;

                    mvRomaneioImagens.CodGraosBalancaCameras = imagemRomaneio.CodGraosBalancaCameras;

                    mvRomaneioImagens.Data = imagemRomaneio.Data;

                    mvRomaneioImagens.DataTemporaria = imagemRomaneio.DataTemporaria;

                    mvRomaneioImagens.TipoImagemRomaneio = imagemRomaneio.TipoImagemRomaneio;

                    mvRomaneioImagens.ImagemBytes = imagemRomaneio.ImagemBytes;

                    GravarImagem(mvRomaneioImagens, imagemRomaneio.Cod == ultimaImagemRomaneio.Cod);
                }
            }
            catch (RegraDeNegocioException rEx)
            {
                throw new RegraDeNegocioException(rEx.Message, rEx);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Stores the images captured for one image type, either for romaneio codRomaneio or, when
        /// codRomaneio is 0 or less, as the session user's pending images.
        /// </summary>
        public void GravarImagemUsuario(int codRomaneio, TipoImagemRomaneio tipoImagemRomaneio, List<MV_ImagemCamera> imagensCapturadas)
        {
            try
            {
                // Returns only when the module is inactive and nothing was captured; either
                // condition alone lets the method go on.
                if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.Instantaneas) && !imagensCapturadas.Any())
                    return;

                var imagensAssociadas = _db.TAB_RomaneiosImagens.Where(ri => ri.TipoImagemRomaneio == tipoImagemRomaneio).OrderBy(ri => ri.Data);

                var imagensRomaneio = imagensAssociadas
                    .Select(ri => new
                    {
                        CodImagem = ri.Cod,
                        ri.CodRomaneio,
                        ri.CodUsuarios,
                        ri.CodGraosBalancaCameras,
                        ri.ImagemBytes
                    }).AsNoTracking().AsQueryable();

                // Candidate rows to overwrite: the romaneio's rows of this type, or the session
                // user's rows of this type without a romaneio.
                if (codRomaneio > 0)
                    imagensRomaneio = imagensRomaneio.Where(x => x.CodRomaneio == codRomaneio);
                else
                    imagensRomaneio = imagensRomaneio.Where(x => x.CodUsuarios == _db.SessionUser.Cod && (x.CodRomaneio ?? 0) == 0);

                //Para grava a última imagem.
                var imagensRomaneioLista = imagensRomaneio.ToList();

                var ultimaImagemCameraCapturada = imagensCapturadas.LastOrDefault();

                // CodUsuario is never set on this instance, so GravarImagem always takes its
                // pending branch here and keeps the bytes in the row.
                var mvRomaneioImagens = new MV_RomaneioImagem();

                foreach (var imagem in imagensCapturadas)
                {
                    // A capture from camera 2 when a camera-2 row with Cod 40 exists updates row
                    // 40; a camera without a row gets Cod 0 and a new row.
                    var imagemId = imagensRomaneioLista.FirstOrDefault(x => x.CodGraosBalancaCameras == imagem.CodGraosBalancaCameras)?.CodImagem ?? 0;

                    mvRomaneioImagens.Cod = imagemId;

                    //Seta novo RomaneioCod
                    mvRomaneioImagens.CodRomaneio = codRomaneio;

                    mvRomaneioImagens.CodGraosBalancaCameras = imagem.CodGraosBalancaCameras;

                    mvRomaneioImagens.DataTemporaria = imagem.DataCaptura;

                    mvRomaneioImagens.TipoImagemRomaneio = tipoImagemRomaneio;

                    mvRomaneioImagens.ImagemBytes = imagem.ImagemBytes;

                    // Only the last captured image, matched by Id, triggers SaveChanges, so all
                    // captures are saved together.
                    GravarImagem(mvRomaneioImagens, imagem.Id == ultimaImagemCameraCapturada.Id);
                }
            }
            catch (RegraDeNegocioException rEx)
            {
                throw new RegraDeNegocioException(rEx.Message, rEx);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
