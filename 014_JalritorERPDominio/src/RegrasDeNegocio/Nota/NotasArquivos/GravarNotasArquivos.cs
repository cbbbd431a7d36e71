/*
 * Stores invoice attachments as database rows plus files in the client's folder, through the
 * shared context. Both methods first insert the row with a placeholder file name and save it, so
 * the generated Cod exists to name the file. The file is then written, and the row is updated with
 * the returned name in a second save. On a business-rule error, the file written in the failing
 * step is deleted and the error is re-thrown.
 */
using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasArquivos.Entidades;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasArquivos
{
    public class GravarNotasArquivos
    {
        private DataBaseEntities _db;

        public GravarNotasArquivos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Each attachment is committed in its own saves, so a failure on a later file leaves the
        /// rows of earlier files in the database.
        /// </summary>
        public void Gravar(MV_NotasArquivos mvNotasArquivos)
        {
            string path = string.Empty;
            string arquivoID = string.Empty;

            try
            {
                TAB_Notas nota = null;

                // Only the CanhotosDuplicatas origin requires the invoice to exist; other origins
                // may leave CodNotas null and the row unlinked.
                if (mvNotasArquivos.Origem == OrigemArquivosNotas.CanhotosDuplicatas)
                {
                    nota = _db.TAB_Notas.Find(mvNotasArquivos.CodNotas);
                    if (nota == null)
                        throw new RegraDeNegocioException("Nota não encontrada.");
                }

                foreach (var itemArq in mvNotasArquivos.Arquivos)
                {
                    TAB_NotasArquivos notaArquivo = new TAB_NotasArquivos();
                    notaArquivo.CodNotas = mvNotasArquivos.CodNotas;
                    notaArquivo.CodUsuarios = _db.SessionUser.Cod;
                    notaArquivo.Data = DateTime.Now;
                    notaArquivo.Descricao = itemArq.Descricao;
                    notaArquivo.Arquivo = "ArquivoTemp";
                    notaArquivo.TAB_Notas = nota;
                    notaArquivo.Origem = mvNotasArquivos.Origem;
                    notaArquivo.Validar(TipoDeValidacao.Insercao, _db);
                    _db.TAB_NotasArquivos.Add(notaArquivo);
                    // This first save assigns notaArquivo.Cod, which becomes the file's name
                    // below.
                    _db.SaveChanges();

                    PathCliente patchCliente = new PathCliente(_db.SessionUser.CodigoCliente);
                    // With a positive invoice key the file goes to that invoice's folder; with
                    // none, it goes to a temporary folder of the session user.
                    if (mvNotasArquivos.CodNotas != null && mvNotasArquivos.CodNotas > 0)
                        path = patchCliente.NotasFolder(mvNotasArquivos.CodNotas.GetValueOrDefault());
                    else
                        path = patchCliente.NotasFolderTemp(_db.SessionUser.Cod);

                    arquivoID = ArquivosHelper.SalvarArquivo(itemArq.ArquivoPostado, path, notaArquivo.Cod.ToString());
                    notaArquivo.Arquivo = arquivoID;

                    _db.Entry(notaArquivo).State = System.Data.Entity.EntityState.Modified;
                    _db.SaveChanges();
                    // Reset after each committed file, so a failure in the next iteration never
                    // deletes a file whose row is already saved.
                    arquivoID = string.Empty;
                }
            
            }
            catch (RegraDeNegocioException ex)
            {
                // arquivoID names the file written in the failing iteration, or is empty if that
                // iteration wrote none; the files of rows already saved stay.
                ArquivosHelper.DeletarArquivo(path, arquivoID);
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Inserts a mobile attachment when Cod is 0, or updates only the description and date of
        /// an existing one when Cod is positive, without touching its file. Returns null, not an
        /// error, when a positive CodNota points to no invoice.
        /// </summary>
        public TAB_NotasArquivos GravarArquivoMobile(NotaArquivo notaArquivo)
        {
            string path = string.Empty;
            string arquivoID = string.Empty;

            try
            {

                var notaArq = new TAB_NotasArquivos();

                if (notaArquivo.CodNota > 0)
                {
                    notaArq.TAB_Notas = _db.TAB_Notas.Find(notaArquivo.CodNota);
                    if (notaArq.TAB_Notas == null)
                        return null;
                }
                   
                var tipoValidacao = TipoDeValidacao.Insercao;

                // For an update the new object is replaced by the stored row, so the invoice found
                // above serves only as an existence check.
                if (notaArquivo.Cod > 0)
                {
                    notaArq = _db.TAB_NotasArquivos.Find(notaArquivo.Cod);
                    if (notaArq == null)
                        throw new RegraDeNegocioException("Arquivo da nota não foi encontrado.");

                    tipoValidacao = TipoDeValidacao.Alteracao;
                }
                else
                {
                    notaArq.CodNotas = notaArquivo.CodNota;
                    notaArq.Origem = OrigemArquivosNotas.CanhotosDuplicatas;
                    notaArq.CodUsuarios = _db.UsuarioAtivo.Cod;
                    notaArq.Arquivo = "ArquivoTemp";
                }

                notaArq.Descricao = notaArquivo.Descricao;
                notaArq.Data = notaArquivo.Data;
                notaArq.Validar(tipoValidacao, _db);

                if (tipoValidacao == TipoDeValidacao.Alteracao)
                    _db.Entry(notaArq).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_NotasArquivos.Add(notaArq);

                // For a new row this save also assigns Cod before the file is written under it.
                _db.SaveChanges();
        
                //Controle para enviar e excluir arquivo.
                if (notaArquivo.Cod == 0)
                {
                    PathCliente patchCliente = new PathCliente(_db.SessionUser.CodigoCliente);
                    // The folder comes from CodNota as given, with no temporary-folder branch as
                    // in Gravar.
                    path = patchCliente.NotasFolder(notaArquivo.CodNota);

                    arquivoID = ArquivosHelper.SalvarArquivo(notaArquivo.ArquivoBase64, path, notaArquivo.NomeArquivo, notaArq.Cod.ToString());
                    notaArq.Arquivo = arquivoID;

                    _db.Entry(notaArq).State = System.Data.Entity.EntityState.Modified;
                    _db.SaveChanges();
                }
                return notaArq;

            }
            catch (RegraDeNegocioException ex)
            {
                // path is set only once the file step starts, so failures before it, including
                // every update, delete nothing.
                if (!string.IsNullOrWhiteSpace(path))
                    ArquivosHelper.DeletarArquivo(path, arquivoID);
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
