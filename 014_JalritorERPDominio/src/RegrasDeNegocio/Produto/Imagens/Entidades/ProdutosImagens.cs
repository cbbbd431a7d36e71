/*
 * Data carriers for product images: ProdutosImagens is the upload request read by
 * GravarProdutosImagens, MV_Imagens describes one stored image, and MV_ProdutosImagensConsulta
 * groups images under a code and text.
 */
using Jalritor.Util;
using Jalritor.Util.UI;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Imagens.Entidades
{
    public class MV_ProdutosImagensConsulta
    {
        public MV_ProdutosImagensConsulta() {
            // Starts with an empty list so callers can add images without a null check.
            Imagens = new List<MV_Imagens>();
        }
        public int Cod { get; set; }
        public string Texto { get; set; }
        public List<MV_Imagens> Imagens { get; set; }
    }

    public class ProdutosImagens
    {
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public bool UtilizarSistema { get; set; }
        public List<ArquivosHelper.Arquivo> Arquivos { get; set; }
        public List<int> CodECommerces { get; set; }
    }

    public class MV_Imagens
    {
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public string NomeArquivo { get; set; }
        public bool Padrao { get; set; }
    }
}
