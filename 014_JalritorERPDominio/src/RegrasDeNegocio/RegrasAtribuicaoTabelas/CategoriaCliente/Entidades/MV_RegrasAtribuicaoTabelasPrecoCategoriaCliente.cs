/*
 * Holds one link between a price-table assignment rule and a client category. The save class reads
 * it as input, and Descricao carries a text to display.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.CategoriaCliente.Entidades
{
    public class MV_RegrasAtribuicaoTabelasPrecoCategoriaCliente
    {
        public int Cod { get; set; }
        public int CodClientesCategoria { get; set; }
        public int CodRegrasAtribuicaoTabelasPreco { get; set; }
        public string Descricao { get; set; }

        internal TAB_RegrasAtribuicaoTabelasPreco TAB_RegrasAtribuicaoTabelasPreco { get; set; }
    }
}
