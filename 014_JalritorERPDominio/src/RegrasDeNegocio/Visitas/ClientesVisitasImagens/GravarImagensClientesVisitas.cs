/*
 * Stores client-visit images as files in a folder for each visit, plus matching
 * TAB_ClientesVisitasImagens rows. GravarImagens handles web uploads: it checks the count limit,
 * sanitizes each name, writes resized copies and saves one row per file right away.
 * GravarImagemMobile creates or updates a single image from base64 data, and it can defer the save
 * to the caller. Both paths go through MontaEntidade to build rows and through SalvarImagem to
 * validate and attach them. On a business error, they delete the files written for the image being
 * handled.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Visitas.ClientesVisitasImagens.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Visitas.ClientesVisitasImagens
{
    public class GravarImagensClientesVisitas
    {
        private DataBaseEntities db { get; set; }

        /// <summary>
        /// A null context makes the class open its own; otherwise every query and save shares the
        /// caller's context.
        /// </summary>
        public GravarImagensClientesVisitas(DataBaseEntities db)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        public void GravarImagens(Entidades.ClientesVisitasImagens clientesVisitasImagens)
        {

            string caminho = string.Empty;
            string nomeArquivo = string.Empty;
            string extensaoArquivo = string.Empty;
            int quantidadeImagens;
            ArrayList arquivosSalvos = new ArrayList();
            TAB_ClientesVisitasImagens tabClientesVisitasImagens = new TAB_ClientesVisitasImagens();

            try
            {
                // The limit counts rows already stored for the visit plus the files in this batch.
                // For example, 95 stored plus 6 new gives 101 and is rejected, while 95 plus 5 is
                // allowed.
                quantidadeImagens = db.TAB_ClientesVisitasImagens
                                    .Where(img => img.CodClientesVisitas == clientesVisitasImagens.CodClientesVisitas)
                                    .Select(img => img.Cod).Count() + clientesVisitasImagens.Arquivos.Count;

                // The check runs before any file is written, so a rejected batch leaves the disk
                // untouched.
                if (quantidadeImagens > 100)
                    throw new RegraDeNegocioException("Limite máximo de imagens é 100!");

                foreach (Util.UI.ArquivosHelper.Arquivo arquivo in clientesVisitasImagens.Arquivos)
                {
                    // The name and extension are split so that only the name part is changed; the
                    // extension is later added back to every derived file name.
                    nomeArquivo = System.IO.Path.GetFileNameWithoutExtension(arquivo.ArquivoPostado.FileName);
                    extensaoArquivo = System.IO.Path.GetExtension(arquivo.ArquivoPostado.FileName);

                    caminho = RetornaCaminhoImagem(clientesVisitasImagens.CodClientesVisitas);

                    // traduz o nome do arquivo, pois na hora de exibir a tabela / imagem necessita do nome original
                    nomeArquivo = Regex.Replace(nomeArquivo, @"\s", "_");
                    // After whitespace becomes underscores, the remaining dots are also replaced.
                    // For example, "foto da visita.v2.jpg" gives the name "foto da visita.v2",
                    // which ends as "foto_da_visita_v2" with extension ".jpg".
                    nomeArquivo = Evvavex.Util.TextoHelper.RemoveAcentos(nomeArquivo).Replace(".", "_");

                    // The two lists are built in the same order, so the "_prev" name is added
                    // together with 100 and the plain name with 1024.
                    ArrayList descricaoArquivos = new ArrayList();
                    ArrayList tamanhoMaximoImagemRedimencionar = new ArrayList();

                    descricaoArquivos.Add(nomeArquivo + "_prev" + extensaoArquivo);
                    descricaoArquivos.Add(nomeArquivo + "" + extensaoArquivo);

                    // 100 e 1024 = tamanho maximo da imagem no sistema (bem nítido)
                    tamanhoMaximoImagemRedimencionar.Add("100");
                    tamanhoMaximoImagemRedimencionar.Add("1024");

                    // Records every file name that may exist for this image, including the
                    // "_original" copy, so the catch block can remove them all.
                    arquivosSalvos.Add(nomeArquivo + "_prev" + extensaoArquivo);
                    arquivosSalvos.Add(nomeArquivo + "_original" + extensaoArquivo);
                    arquivosSalvos.Add(nomeArquivo + "" + extensaoArquivo);

                    //Salvar imagem
                    nomeArquivo = Jalritor.Util.UI.ArquivosHelper.SalvarImagem(arquivo.ArquivoPostado, caminho, "", descricaoArquivos, tamanhoMaximoImagemRedimencionar);

                    // Builds a new row (Cod 0) with the caption from the upload, and the name
                    // returned by the save call rather than the sanitized one. It is linked to the
                    // visit entity loaded by its code.
                    tabClientesVisitasImagens = MontaEntidade(0, clientesVisitasImagens.CodClientesVisitas, arquivo.Descricao, nomeArquivo, db.TAB_ClientesVisitas.Where(x => x.Cod == clientesVisitasImagens.CodClientesVisitas).FirstOrDefault());

                    // Each image is saved on its own right away, so images already handled stay
                    // stored if a later one in the loop fails.
                    SalvarImagem(tabClientesVisitasImagens, true);

                    // Cleared after each image is saved, so a later failure deletes only the files
                    // of the image in progress.
                    arquivosSalvos.Clear();
                }
            }
            catch (RegraDeNegocioException exception)
            {
                //caso ocorra erro, deleta os arquivos gerados
                foreach (string arqDel in arquivosSalvos)
                {
                    // Deletion uses the folder from the last image processed; a failure before the
                    // loop leaves the list empty and deletes nothing.
                    Jalritor.Util.UI.ArquivosHelper.DeletarArquivo(caminho, arqDel);
                }
                throw new RegraDeNegocioException(exception.Message, exception);
            }

        }

        /// <summary>
        /// Creates or updates one image sent as base64. persisteEntidade decides whether this
        /// method saves or leaves the changes for the caller.
        /// </summary>
        public TAB_ClientesVisitasImagens GravarImagemMobile(Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades.VisitaImagem imagem, TAB_ClientesVisitas tabClientesVisitas = null, bool persisteEntidade = true)
        {
            string caminho = string.Empty;
            string nomeArquivo = string.Empty;

            try
            {
                TAB_ClientesVisitasImagens entidadeImagem;

                // A positive Cod means update: only the caption and registration date change, and
                // the stored file is kept.
                if (imagem.Cod > 0)
                {
                    entidadeImagem = db.TAB_ClientesVisitasImagens.Find(imagem.Cod);

                    if (entidadeImagem == null)
                        throw new RegraDeNegocioException("Imagem não foi encontrado, não foi possível realizar a atualização.");

                    entidadeImagem.Legenda = imagem.Legenda;
                    entidadeImagem.DataRegistro = imagem.DataRegistro;
                }
                else
                {
                    // New rows start with the name "ArquivoTemp", which is replaced below once the
                    // file has been written.
                    entidadeImagem = MontaEntidade(imagem.Cod, imagem.CodVisita, imagem.Legenda, "ArquivoTemp", tabClientesVisitas, imagem.Latitude != null ? (decimal?)imagem.Latitude : null, imagem.Longitude != null ? (decimal?)imagem.Longitude : null, imagem.DataRegistro);
                }

                SalvarImagem(entidadeImagem, persisteEntidade);

                // The row is saved first so that entidadeImagem.Cod is known. The real file name
                // then needs a second SaveChanges. When the save is deferred, a unique name is
                // used and the caller's SaveChanges stores it.
                if (imagem.Cod == 0)
                {
                    caminho = RetornaCaminhoImagem(entidadeImagem.CodClientesVisitas);

                    // The final name uses the row's Cod when it has been saved, or a GUID in "N"
                    // format (32 hex digits, no hyphens) when the save is deferred.
                    nomeArquivo = Jalritor.Util.UI.ArquivosHelper.SalvarArquivo(imagem.ArquivoBase64, caminho, imagem.NomeArquivo, persisteEntidade ? entidadeImagem.Cod.ToString() : Guid.NewGuid().ToString("N"));

                    entidadeImagem.NomeArquivo = nomeArquivo;
                    if (persisteEntidade)
                    {
                        // The row is marked Modified so that the new file name is written by this
                        // second SaveChanges.
                        db.Entry(entidadeImagem).State = EntityState.Modified;
                        db.SaveChanges();
                    }
                }

                return entidadeImagem;
            }
            catch (RegraDeNegocioException exception)
            {
                //caso ocorra erro, deleta os arquivos gerados
                if (!string.IsNullOrWhiteSpace(caminho))
                    Jalritor.Util.UI.ArquivosHelper.DeletarArquivo(caminho, nomeArquivo);
                throw new RegraDeNegocioException(exception.Message, exception);
            }
        }

        /// <summary>
        /// Chooses the validation mode and the context operation from Cod: 0 means insert, and a
        /// positive Cod means update.
        /// </summary>
        private void SalvarImagem(TAB_ClientesVisitasImagens tabClientesVisitasImagens, bool persisteEntidade)
        {
            TipoDeValidacao tipoValidacao = TipoDeValidacao.Incluir;

            if (tabClientesVisitasImagens.Cod > 0)
                tipoValidacao = TipoDeValidacao.Alterar;

            // Validation runs before the row is attached, so a validation error leaves the context
            // unchanged.
            tabClientesVisitasImagens.Validar(tipoValidacao, db);

            // Existing rows are attached as Modified, so every column is written; new rows are
            // added for insertion.
            if (tabClientesVisitasImagens.Cod > 0)
                db.Entry(tabClientesVisitasImagens).State = EntityState.Modified;
            else
                db.TAB_ClientesVisitasImagens.Add(tabClientesVisitasImagens);

            if (persisteEntidade)
                db.SaveChanges();
        }

        /// <summary>
        /// Builds a new row object from plain values; it does not query the database.
        /// </summary>
        private TAB_ClientesVisitasImagens MontaEntidade(int cod, int codClientesVisitas, string legenda, string nomeArquivo, TAB_ClientesVisitas tabClientesVisitas, decimal? latitude = null, decimal? longitude = null, DateTime? dataRegistro = null)
        {
            TAB_ClientesVisitasImagens tabClientesVisitasImagens = new TAB_ClientesVisitasImagens()
            {
                Cod = cod,
                Legenda = legenda,
                NomeArquivo = nomeArquivo,
                Latitude = latitude,
                Longitude = longitude,
                DataRegistro = dataRegistro
            };

            // The visit entity takes precedence over its code, which lets Entity Framework fill
            // the foreign key on save even for a visit that has not been inserted yet. With
            // neither value, the key keeps its default.
            if (tabClientesVisitas != null)
                tabClientesVisitasImagens.TAB_ClientesVisitas = tabClientesVisitas;
            else if (codClientesVisitas > 0)
                tabClientesVisitasImagens.CodClientesVisitas = codClientesVisitas;

            return tabClientesVisitasImagens;
        }

        /// <summary>
        /// One folder per visit; visit 42 maps to "~/../Imagens/ClientesVisitas/42/". The same
        /// sanitized name in two visits therefore never collides.
        /// </summary>
        private string RetornaCaminhoImagem(int codClientesVisitas)
        {
            return String.Format("~/../Imagens/ClientesVisitas/{0}/", codClientesVisitas);
        }
    }
}
