/*
 * Deletes a product image record and its files on disk, and if the deleted image was the product's
 * default, marks another image of the same product as default. Excluir finds the record and builds
 * three paths in the product folder: the file itself plus "_original" and "_prev" variants with
 * the same extension. It maps them through HttpContext.Current and runs the entity's exclusion
 * validation. Only then does it delete the files and remove the entity. HttpContext.Current must
 * be available when it runs.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Imagens
{
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.Util;
    using Jalritor.Util.UI.Mensagens.Exception;
    using System;
    using System.IO;
    using System.Linq;
    using System.Web;

    public class ExcluirImagem
    {
        private DataBaseEntities db;

        /// <summary>
        /// A null context is replaced by a new DataBaseEntities.
        /// </summary>
        public ExcluirImagem(DataBaseEntities db)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// Exclui uma imagem do banco de dados do sistema e a exclui em disco
        /// </summary>
        /// <param name="codigo">codigo de imagem a ser excluído</param>
        /// <param name="persisteEntidade">informa se realizará ou não a persistencia dos dados</param>
        public void Excluir(Int32 codigo, Boolean persisteEntidade, Int32 codProdutos = 0)
        {
            try
            {
                TAB_ProdutosImagens tabProdutoImagens = this.db.TAB_ProdutosImagens.Find(codigo);

                // A missing record throws before any file or row is touched.
                if (tabProdutoImagens == null)
                    throw new RegraDeNegocioException("Imagem não foi encontrada para realizar a exclusão.");

                var imagemPadrao = tabProdutoImagens.Padrao;
                // A codProdutos of 0 means the product code is taken from the record itself.
                if (codProdutos == 0)
                    codProdutos = Convert.ToInt32(tabProdutoImagens.CodProdutos);
                String nameImagem = Path.GetFileNameWithoutExtension(tabProdutoImagens.NomeArquivo);

                // For product 7 and file "foto.png", the three paths end in "7/foto.png",
                // "7/foto_original.png" and "7/foto_prev.png"; they use the record's CodProdutos,
                // not the parameter.
                String pathFile = string.Format("../Imagens/Produtos/{0}/{1}", tabProdutoImagens.CodProdutos, tabProdutoImagens.NomeArquivo);
                String extensaoImagem = Path.GetExtension(pathFile);
                String pathFileOrinal = string.Format("../Imagens/Produtos/{0}/{1}_original{2}", tabProdutoImagens.CodProdutos, nameImagem, extensaoImagem);
                String pathFilePrev = string.Format("../Imagens/Produtos/{0}/{1}_prev{2}", tabProdutoImagens.CodProdutos, nameImagem, extensaoImagem);


                pathFile = HttpContext.Current.Server.MapPath(pathFile);
                pathFileOrinal = HttpContext.Current.Server.MapPath(pathFileOrinal);
                pathFilePrev = HttpContext.Current.Server.MapPath(pathFilePrev);

                var arrayImagens = new[] { pathFile, pathFileOrinal, pathFilePrev };

                // Validation runs before the files are deleted, so a validation failure leaves
                // both the files and the record in place.
                tabProdutoImagens.Validar(TipoDeValidacao.Exclusao, db);

                for (int i = 0; i < arrayImagens.Length; i++)
                {
                    // Files that don't exist are skipped without error.
                    if (File.Exists(arrayImagens[i]))
                        File.Delete(arrayImagens[i]);
                }

                // Remove da memoria
                this.db.TAB_ProdutosImagens.Remove(tabProdutoImagens);


                // Realiza o commit no DataBase
                if (persisteEntidade)
                    this.db.SaveChanges();

                // Se a imagem excluida for a padrão
                if (imagemPadrao.GetValueOrDefault())
                {
                    var listagemDeImagens = this.db.TAB_ProdutosImagens.Where(img => img.CodProdutos == codProdutos).Select(img => img.Cod).Count();
                    // Se ainda existem imagens atreladas a esse produto
                    if (listagemDeImagens > 0)
                    {
                        // The query excludes codigo, so the removed image is not chosen even when
                        // its removal has not been saved; no ordering is given, so the database
                        // picks the row.
                        var codigoDaImagemPadraoAtualizada = this.db.TAB_ProdutosImagens.Where(img => img.Cod != codigo && img.CodProdutos == codProdutos).Select(img => img.Cod).FirstOrDefault();
                        // The default flag is set with raw SQL sent directly, not through the
                        // tracked entities.
                        this.db.ExecutaSQLCommandScalar(String.Format("Update TAB_ProdutosImagens SET Padrao = 1 Where Cod = {0}", codigoDaImagemPadraoAtualizada), false);

                    }

                }
            }
            catch (RegraDeNegocioException ex)
            {
                // Business exceptions are rethrown with the same message; file and other
                // exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

    }
}
