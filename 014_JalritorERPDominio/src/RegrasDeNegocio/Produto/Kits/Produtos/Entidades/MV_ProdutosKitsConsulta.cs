/*
 * Read model for one kit item with five price slots, each pairing a price with its price-type
 * code. The index-based get and set methods map slot numbers 1 to 5 onto the fixed properties, so
 * callers can loop over the price tables by number instead of naming each property.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Produtos.Entidades
{
    public class MV_ProdutosKitsConsulta
    {
        public MV_ProdutosKitsConsulta()
        {
        }

        public int Cod { get; set; }
        public int CodProdutosPai { get; set; }
        public int CodProdutos { get; set; }
        public string DescricaoProduto { get; set; }
        public decimal Quantidade { get; set; }
        public decimal Precos1 { get; set; }
        public decimal Precos2 { get; set; }
        public decimal Precos3 { get; set; }
        public decimal Precos4 { get; set; }
        public decimal Precos5 { get; set; }
        /// <summary>
        /// Returns the price of slot indiceTabela. Any index outside 1 to 5 yields zero; for
        /// example, getPrecos(3) returns Precos3 and getPrecos(6) returns 0.0000m.
        /// </summary>
        public decimal getPrecos(int indiceTabela)
        {
            switch (indiceTabela)
            {
                case 1:
                    return Precos1;
                case 2:
                    return Precos2;
                case 3:
                    return Precos3;
                case 4:
                    return Precos4;
                case 5:
                    return Precos5;
                default:
                    return 0.0000m;
            }
        }
        /// <summary>
        /// Stores the price in the slot given by indiceTabela. An index outside 1 to 5 matches no
        /// case, so nothing changes and no error is raised.
        /// </summary>
        public void setPrecos(int indiceTabela, decimal precos)
        {
            switch (indiceTabela)
            {
                case 1:
                    Precos1 = precos;
                    break;
                case 2:
                    Precos2 = precos;
                    break;
                case 3:
                    Precos3 = precos;
                    break;
                case 4:
                    Precos4 = precos;
                    break;
                case 5:
                    Precos5 = precos;
                    break;
            }
        }

        /// <summary>
        /// Price-type codes for the five slots, paired by number with Precos1 to Precos5.
        /// </summary>
        public int CodProdutosPrecosTipos1 { get; set; }
        public int CodProdutosPrecosTipos2 { get; set; }
        public int CodProdutosPrecosTipos3 { get; set; }
        public int CodProdutosPrecosTipos4 { get; set; }
        public int CodProdutosPrecosTipos5 { get; set; }

        /// <summary>
        /// Uses the same slot mapping as getPrecos. An unknown index returns 0, which the caller
        /// cannot tell apart from a stored code of 0.
        /// </summary>
        public int getCodProdutosPrecosTipos(int indiceTabela)
        {
            switch (indiceTabela)
            {
                case 1:
                    return CodProdutosPrecosTipos1;
                case 2:
                    return CodProdutosPrecosTipos2;
                case 3:
                    return CodProdutosPrecosTipos3;
                case 4:
                    return CodProdutosPrecosTipos4;
                case 5:
                    return CodProdutosPrecosTipos5;
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Writes the price-type code for a slot; as in setPrecos, an index outside 1 to 5 is
        /// ignored.
        /// </summary>
        public void setCodProdutosPrecosTipos(int indiceTabela, int codProdutosPrecosTipos)
        {
            switch (indiceTabela)
            {
                case 1:
                    CodProdutosPrecosTipos1 = codProdutosPrecosTipos;
                    break;
                case 2:
                    CodProdutosPrecosTipos2 = codProdutosPrecosTipos;
                    break;
                case 3:
                    CodProdutosPrecosTipos3 = codProdutosPrecosTipos;
                    break;
                case 4:
                    CodProdutosPrecosTipos4 = codProdutosPrecosTipos;
                    break;
                case 5:
                    CodProdutosPrecosTipos5 = codProdutosPrecosTipos;
                    break;
            }
        }
    }
}
