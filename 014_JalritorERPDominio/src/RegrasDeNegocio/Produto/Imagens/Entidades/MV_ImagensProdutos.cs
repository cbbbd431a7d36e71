/*
 * Describes one product image by its code, its product code, its file name and a default flag.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Imagens.Entidades
{
    public class MV_ImagensProdutos
    {
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public string NomeArquivo { get; set; }
        public bool Padrao { get; set; }
    }
}
