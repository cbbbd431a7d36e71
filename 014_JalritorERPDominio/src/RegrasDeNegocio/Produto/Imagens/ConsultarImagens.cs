/*
 * Reads a product's image records from the database and turns them into MV_Imagens view models.
 * CarregarDados builds a query, not yet run, over one product's images, with each file name
 * prefixed by that product's image folder, and then sorts it. RetornaDescricaoImagem fetches the
 * stored file name of a single image. RetornaProdutosImagensSistema loads a product together with
 * the images flagged for system use or as default, putting the default first. All three methods
 * read through the one context held in the db field.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Imagens
{
    using Evvavex.Util;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Imagens.Entidades;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using System.Linq;
    using System.Web.UI.WebControls;

    public class ConsultarImagens
    {

        private DataBaseEntities db;

        /// <summary>
        /// With no context passed, a new DataBaseEntities is created, so this instance only sees
        /// changes made through its own context.
        /// </summary>
        public ConsultarImagens(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// Null CodProdutos becomes 0 and null Padrao becomes false; for example, product 12 with
        /// file "a.jpg" gives NomeArquivo "../Imagens/Produtos/12/a.jpg".
        /// </summary>
        public IQueryable<MV_Imagens> CarregarDados(int codProdutos, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var pathArquivos = "../Imagens/Produtos/" + codProdutos.ToString() + "/";
            var resultado = this.db.TAB_ProdutosImagens.Where(pImg => pImg.CodProdutos == codProdutos)
                .Select(pImg => new MV_Imagens()
                {
                    Cod = pImg.Cod,
                    CodProdutos = pImg.CodProdutos ?? 0,
                    NomeArquivo = pathArquivos + pImg.NomeArquivo,
                    Padrao = pImg.Padrao ?? false
                });

            // "Cod" is the only recognised sort key; any other value, including the empty default,
            // sorts by Cod descending and ignores direcaoOrdem.
            switch (ordem)
            {
                case "Cod":
                    {
                        if (direcaoOrdem == SortDirection.Ascending)
                            resultado = resultado.OrderBy(x => x.Cod);
                        else
                            resultado = resultado.OrderByDescending(x => x.Cod);
                        break;
                    }

                default:
                    {
                        resultado = resultado.OrderByDescending(x => x.Cod);
                        break;
                    }
            }
            return resultado;
        }

        public string RetornaDescricaoImagem(int codImagem)
        {
            // Returns the bare stored file name without the folder prefix, or null when no image
            // has that code.
            return this.db.TAB_ProdutosImagens.Where(pimg => pimg.Cod == codImagem).Select(pimg => pimg.NomeArquivo).FirstOrDefault();
        }

        public MV_ProdutosImagensConsulta RetornaProdutosImagensSistema(int codProdutos)
        {
            // Returns null for an unknown product; images sort with Padrao true first, then by Cod
            // ascending, keep the raw file name, and leave Padrao unset.
            return this.db.TAB_Produtos.Where(prod => prod.Cod == codProdutos).Select(prod => new MV_ProdutosImagensConsulta()
            {
                Cod = prod.Cod,
                Texto = prod.Texto,
                Imagens = this.db.TAB_ProdutosImagens.Where(pImg => pImg.CodProdutos == codProdutos && (pImg.UtilizarSistema == true || pImg.Padrao == true)).OrderByDescending(pImg => pImg.Padrao).ThenBy(pImg => pImg.Cod).Select(pImg => new MV_Imagens()
                {
                    Cod = pImg.Cod,
                    CodProdutos = pImg.CodProdutos ?? 0,
                    NomeArquivo = pImg.NomeArquivo,
                }).ToList(),
            }).FirstOrDefault();
        }


    }
}
