/*
 * Carries one client link of a price-table rule between the query and save code. When the internal
 * rule reference is set, saving uses it in place of the rule key.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Clientes.Entidades
{
    public class MV_RegrasAtribuicaoTabelasPrecoClientes
    {
        public int Cod { get; set; }
        public int CodClientes { get; set; }
        public int CodRegrasAtribuicaoTabelasPreco { get; set; }
        public string Descricao { get; set; }
        internal Repositorio.ModelERP.TAB_RegrasAtribuicaoTabelasPreco TAB_RegrasAtribuicaoTabelasPreco { get; set; }
        
    }
}
