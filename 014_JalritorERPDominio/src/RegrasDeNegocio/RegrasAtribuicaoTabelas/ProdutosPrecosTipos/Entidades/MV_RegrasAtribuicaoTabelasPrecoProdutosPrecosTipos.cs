/*
 * One link between a price-assignment rule and a product price type, with the type's description
 * for display. The internal navigation lets saving attach a parent rule entity.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.ProdutosPrecosTipos.Entidades
{
    public class MV_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos
    {


        public int Cod { get; set; }

        public int CodProdutosPrecosTipos { get; set; }

        public int CodRegrasAtribuicaoTabelasPreco { get; set; }

        public string Descricao { get; set; }

        internal TAB_RegrasAtribuicaoTabelasPreco TAB_RegrasAtribuicaoTabelasPreco { get; set; }
    }
}
