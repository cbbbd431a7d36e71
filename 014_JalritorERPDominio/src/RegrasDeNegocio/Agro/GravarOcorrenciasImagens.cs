/*
 * Saves the images posted for an occurrence. Each file gets a normalized name and is written by
 * ArquivosHelper.SalvarImagem into a folder named after CodOcorrencias, then one validated
 * agro_TAB_OcorrenciasImagens row is committed for it. When a RegraDeNegocioException stops the
 * loop, only the files of the image in progress are deleted. Images saved earlier stay on disk and
 * in the database.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgro;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agro.Entidades;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections;
using System.Text.RegularExpressions;
using System.IO;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agro
{
    public class GravarOcorrenciasImagens
    {
        private DataBaseEntities db;

        public GravarOcorrenciasImagens()
        {
            this.db = new DataBaseEntities();
        }
        /// <summary>
        /// Grava as imagens recebidas pela tela
        /// </summary>
        /// <param name="OcorrenciasImagens">Objeto com todos os arquivos e informações necessárias</param>
        public void Gravar(OcorrenciasImagens OcorrenciasImagens)
        {
            string arquivouploadPath = string.Empty;
            string arquivo = string.Empty;
            string extensao = string.Empty;
            ArrayList arquivosDeletar = new ArrayList();
            try
            {
                agro_TAB_OcorrenciasImagens oAgroOcorrenciasImgs = new agro_TAB_OcorrenciasImagens();
                foreach (var arq in OcorrenciasImagens.Arquivos)
                {
                    arquivo = Path.GetFileNameWithoutExtension(arq.ArquivoPostado.FileName);
                    extensao = Path.GetExtension(arq.ArquivoPostado.FileName);
                    // One folder per occurrence, e.g. CodOcorrencias 42 gives
                    // ".../Ocorrencias/42/".
                    arquivouploadPath = "../../../Imagens/Agro/Ocorrencias/" + OcorrenciasImagens.CodOcorrencias.ToString() + "/";

                    // Example: "Foto Campo.v2.jpg" has base "Foto Campo.v2", whitespace gives
                    // "Foto_Campo.v2", and the dot replacement gives "Foto_Campo_v2".
                    arquivo = Regex.Replace(arquivo, @"\s", "_");
                    arquivo = TextoHelper.RemoveAcentos(arquivo).Replace(".", "_");

                    var nomesArq = new ArrayList();
                    var tamanhos = new ArrayList();
                    // Names and sizes are paired by position: the "_prev" name goes with "100" and
                    // the plain name with "1024".
                    nomesArq.Add(arquivo + "_prev" + extensao); tamanhos.Add("100");
                    nomesArq.Add(arquivo + extensao); tamanhos.Add("1024");

                    #region Deleta os arquivos gerados
                    // The "_original" name is also listed, so cleanup covers it alongside the two
                    // requested names.
                    arquivosDeletar.Add(arquivo + "_prev" + extensao);
                    arquivosDeletar.Add(arquivo + "_original" + extensao);
                    arquivosDeletar.Add(arquivo + extensao);
                    #endregion

                    // The name returned by SalvarImagem is the one stored in NomeArquivo.
                    arquivo = ArquivosHelper.SalvarImagem(arq.ArquivoPostado, arquivouploadPath, string.Empty, nomesArq, tamanhos);

                    oAgroOcorrenciasImgs = new agro_TAB_OcorrenciasImagens();
                    oAgroOcorrenciasImgs.CodOcorrencias = OcorrenciasImagens.CodOcorrencias;
                    oAgroOcorrenciasImgs.NomeArquivo = arquivo;
                    oAgroOcorrenciasImgs.Validar(Util.TipoDeValidacao.Inserir, db);
                    db.agro_TAB_OcorrenciasImagens.Add(oAgroOcorrenciasImgs);
                    db.SaveChanges();


                    // Cleared once the row is committed, so a failure on a later image leaves this
                    // image's files in place.
                    arquivosDeletar.Clear();
                }
            }
            catch (RegraDeNegocioException exc)
            {
                #region Exclui os arquivos gravados!
                // Only business-rule exceptions reach this cleanup; any other exception propagates
                // with the written files kept.
                foreach (string nomeArquivo in arquivosDeletar)
                {
                    ArquivosHelper.DeletarArquivo(arquivouploadPath, nomeArquivo);
                }
                #endregion

                throw new RegraDeNegocioException(exc.Message, exc);
            }
        }
    }
}
