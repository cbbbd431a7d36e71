/*
 * Flat record pairing a product, referenced by CodProduto with its Produto and Mapa text carried
 * alongside, with Cultura and TipoAplicacao values.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicosPortal.Entidades
{
    public class MV_ProdutoCultura
    {
        public int Cod { get; set; }

        public int CodProduto { get; set; }

        public string Produto { get; set; }

        public string Mapa { get; set; }

        public string Cultura { get; set; }

        public string TipoAplicacao { get; set; }
    }
}
