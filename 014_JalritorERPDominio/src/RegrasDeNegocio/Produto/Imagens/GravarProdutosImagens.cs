/*
 * Saves uploaded images for one product. It first checks the 100-image limit, then for each file
 * normalizes the name, rejects a name already stored for that product, writes resized copies to
 * the product's folder, and inserts a TAB_ProdutosImagens row plus one link row per e-commerce
 * code. Each file is committed with its own SaveChanges, so files handled before a failure stay
 * saved. On a business-rule error, the files written for the current file are deleted and the
 * error is rethrown.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Imagens.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections;
using System.Data;
using System.Linq;
using System.Web;
using System.Text.RegularExpressions;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Imagens
{
    public class GravarProdutosImagens
    {
        /// <summary>
        /// One context per instance, shared by every query and insert in Gravar.
        /// </summary>
        DataBaseEntities db;
        #region Construtores
        public GravarProdutosImagens()
        {
            db = new DataBaseEntities();
        }
        #endregion Construtores

        #region Métodos
        public void Gravar(ProdutosImagens produtosImagens)
        {
            String path = string.Empty;
            string nomeArquivo = string.Empty;
            string extensao = string.Empty;

            ArrayList arquivosUpload = new ArrayList();
            try
            {
                // Stored rows plus the files in this request: 98 stored and 3 uploaded gives 101,
                // which rejects the whole request before any file is written.
                int totalImagens =
                                    db.TAB_ProdutosImagens
                                    .Where(p => p.CodProdutos == produtosImagens.CodProdutos)
                                    .Select(p => p.Cod)
                                    .Count() + produtosImagens.Arquivos.Count;

                if (totalImagens > 100) {
                    throw new RegraDeNegocioException("Limite máximo de imagens é 100.");
                }

                bool imagemPadrao = true;

                TAB_ProdutosImagens produtoImagem = new TAB_ProdutosImagens();
                foreach (ArquivosHelper.Arquivo arquivo in produtosImagens.Arquivos)
                {
                    nomeArquivo = System.IO.Path.GetFileNameWithoutExtension(arquivo.ArquivoPostado.FileName);
                    extensao = System.IO.Path.GetExtension(arquivo.ArquivoPostado.FileName);
                    path = "../Imagens/Produtos/" + produtosImagens.CodProdutos.ToString() + "/";

                    // Whitespace and dots become underscores and accents are removed, so "foto
                    // 1.2.jpg" gives "foto_1_2" with extension ".jpg".
                    nomeArquivo = Regex.Replace(nomeArquivo, @"\s", "_");
                    nomeArquivo = nomeArquivo.RemoveAcentos().Replace(".", "_");

                    // Names are compared after normalization, so "a b.jpg" and "a_b.jpg" collide.
                    // Earlier files in the loop are already saved, so a repeated name within one
                    // request also fails here.
                    if (db.TAB_ProdutosImagens.Any(x => x.NomeArquivo == nomeArquivo + extensao && x.CodProdutos == produtosImagens.CodProdutos))
                    {
                        throw new RegraDeNegocioException($"Já existe uma imagem gravada com o nome informado.");
                    }

                    var arquivosDestino = new ArrayList();
                    var imagensPixel = new ArrayList();

                    // Each destination name pairs by position with a size in imagensPixel: the
                    // _prev copy with 100, the plain name with 1024.
                    arquivosDestino.Add($"{nomeArquivo}_prev{extensao}");
                    arquivosDestino.Add($"{nomeArquivo}{extensao}");

                    imagensPixel.Add("100");
                    imagensPixel.Add("1024");


                    // Recorded before SalvarImagem runs, so the catch block can delete them if a
                    // later step fails.
                    arquivosUpload.Add($@"{nomeArquivo}_prev{extensao}");
                    arquivosUpload.Add($@"{nomeArquivo}_original{extensao}");
                    arquivosUpload.Add($@"{nomeArquivo}{extensao}");
                    nomeArquivo = ArquivosHelper.SalvarImagem(arquivo.ArquivoPostado, path, "", arquivosDestino, imagensPixel, 0);

                    if (imagemPadrao)
                    {
                        // Only a product's first image is marked Padrao. After the first save in
                        // this loop the product has rows, so the flag turns false from the second
                        // file on and stays false.
                        if (db.TAB_ProdutosImagens.Where(p => p.CodProdutos == produtosImagens.CodProdutos).Select(p => p.Cod).Count() > 0)
                        {
                            imagemPadrao = false;
                        }
                    }

                    produtoImagem = new TAB_ProdutosImagens();
                    produtoImagem.CodProdutos = produtosImagens.CodProdutos;
                    produtoImagem.Padrao = imagemPadrao;
                    produtoImagem.NomeArquivo = nomeArquivo;
                    produtoImagem.UtilizarSistema = produtosImagens.UtilizarSistema;
                    produtoImagem.TAB_Produtos = db.TAB_Produtos.Where(x => x.Cod == produtosImagens.CodProdutos).FirstOrDefault();

                    produtoImagem.Validar(TipoDeValidacao.Inclusao, db);
                    db.TAB_ProdutosImagens.Add(produtoImagem);

                    // Each link row points to the new image through the navigation property, so it
                    // gets the image key when both are saved.
                    foreach (int codECommerce in produtosImagens.CodECommerces)
                    {
                        TAB_ProdutosImagensECommerce produtoECommerce = new TAB_ProdutosImagensECommerce();

                        produtoECommerce.CodECommerce = codECommerce;
                        produtoECommerce.TAB_ProdutosImagens = produtoImagem;
                        produtoECommerce.Validar(TipoDeValidacao.Inclusao, db);
                        db.TAB_ProdutosImagensECommerce.Add(produtoECommerce);
                    }

                    db.SaveChanges();
                    // Cleared after the commit, so a later failure does not delete this file's
                    // saved images.
                    arquivosUpload.Clear();
                }
            }
            catch (RegraDeNegocioException arq)
            {
                // path holds the folder of the last file processed. It is still empty if the limit
                // check failed, and then the list is empty too.
                foreach (var nomeArquivoUpload in arquivosUpload)
                {
                    ArquivosHelper.DeletarArquivo(path, (String)nomeArquivoUpload, null);
                }
                throw new RegraDeNegocioException(arq.Message, arq);
            }

        }
        #endregion Métodos
    }
}
