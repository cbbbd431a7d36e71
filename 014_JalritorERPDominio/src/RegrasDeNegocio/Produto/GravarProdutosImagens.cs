/*
 * Stores uploaded images for one product. ArquivosHelper.SalvarImagem writes each file under a
 * folder named after the product, and then a TAB_ProdutosImagens row that points to the file is
 * saved on its own. If the product has no images yet, the first new image becomes the default. On
 * RegraDeNegocioException, the files recorded for the failing image are deleted before the error
 * is rethrown.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections;
using System.Linq;
using System.Text.RegularExpressions;
using System.IO;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    public class GravarProdutosImagens
    {
        private DataBaseEntities db;
       

        /// <summary>
        /// Always creates its own context, so these saves cannot join a caller's unit of work.
        /// </summary>
        public GravarProdutosImagens()
        {
            db = new DataBaseEntities();
        }

        public void Gravar(ProdutosImagens ProdutosImagens)
        {
            string diretorio = string.Empty;
            string nomeArquivo = string.Empty;
            string extensaoArquivo = string.Empty;
            var nomeIntanciaArquivosEnvolvidosNoErro = new ArrayList();
            try
            {
                // Stored rows and posted files count together: with 7 stored and 4 posted, 11 > 10
                // rejects the whole batch before any file is written.
                var qtdImagensProduto = db.TAB_ProdutosImagens.Where(p => p.CodProdutos == ProdutosImagens.CodProdutos).Select(p => p.Cod).Count() + ProdutosImagens.Arquivos.Count;
                if(qtdImagensProduto > 10)
                {
                    throw new RegraDeNegocioException("Limite máximo de imagems é 10.");
                }

                var padrao = true;
                var produtosImagens = new TAB_ProdutosImagens();
                foreach (var img in ProdutosImagens.Arquivos)
                {
                    nomeArquivo = Path.GetFileNameWithoutExtension(img.ArquivoPostado.FileName);
                    extensaoArquivo = Path.GetExtension(img.ArquivoPostado.FileName);
                    diretorio = @"../Imagens/Produtos/" + ProdutosImagens.CodProdutos.ToString() + @"/";
                    // Whitespace in the base name becomes underscores, and after
                    // TextoHelper.RetirarAcentos its dots do too; the extension is kept as posted.
                    nomeArquivo = Regex.Replace(nomeArquivo, @"\s", "_");
                    nomeArquivo = TextoHelper.RetirarAcentos(nomeArquivo).Replace(".", "_");
                    ArrayList sufixos = new ArrayList();
                    ArrayList tamanhos = new ArrayList();
                    sufixos.Add(string.Format("{0}_prev{1}", nomeArquivo, extensaoArquivo));
                    sufixos.Add(string.Format("{0}{1}", nomeArquivo, extensaoArquivo));
                    tamanhos.Add("100");
                    tamanhos.Add("1024");
                    // Recording these names before saving lets the catch block remove whatever
                    // this image left in diretorio.
                    nomeIntanciaArquivosEnvolvidosNoErro.Add(string.Format("{0}_prev{1}", nomeArquivo, extensaoArquivo));
                    nomeIntanciaArquivosEnvolvidosNoErro.Add(string.Format("{0}_original{1}", nomeArquivo, extensaoArquivo));
                    nomeIntanciaArquivosEnvolvidosNoErro.Add(string.Format("{0}{1}", nomeArquivo, extensaoArquivo));
                    nomeArquivo = ArquivosHelper.SalvarImagem(img.ArquivoPostado, diretorio, "", sufixos, tamanhos, 0);
                    // After the first pass the product always has a stored row, so padrao turns
                    // false and stays false. Only the first image of a product with no images is
                    // saved as default.
                    if (padrao)
                    {
                        if (db.TAB_ProdutosImagens.Where(p => p.CodProdutos == ProdutosImagens.CodProdutos).Select(p => p.Cod).Count() > 0)
                        {
                            padrao = false;
                        }
                    }
                    produtosImagens = new TAB_ProdutosImagens();
                    produtosImagens.CodProdutos = ProdutosImagens.CodProdutos;
                    produtosImagens.Padrao = padrao;
                    produtosImagens.NomeArquivo = nomeArquivo;
                    produtosImagens.TAB_Produtos = db.TAB_Produtos.Where(x => x.Cod == ProdutosImagens.CodProdutos).FirstOrDefault();
                    produtosImagens.Validar(TipoDeValidacao.CriacaoSemVerificarNulos, db);
                    db.TAB_ProdutosImagens.Add(produtosImagens);
                    // Each image is saved on its own, so a failure on a later file keeps the
                    // earlier rows and files.
                    db.SaveChanges();
                    // Clearing after a successful save limits cleanup to the image in progress.
                    nomeIntanciaArquivosEnvolvidosNoErro.Clear();
                }

                
            }
            catch(RegraDeNegocioException ex)
            {
                // Uses the diretorio of the failing image. A failure from the limit check deletes
                // nothing, because no names are recorded yet. Other exception types skip this
                // cleanup.
                foreach (var arquivo in nomeIntanciaArquivosEnvolvidosNoErro)
                {
                    ArquivosHelper.DeletarArquivo(diretorio, arquivo.ToString());
                }
                throw new RegraDeNegocioException(ex.Message ,ex);
            }
        }
    }
}
