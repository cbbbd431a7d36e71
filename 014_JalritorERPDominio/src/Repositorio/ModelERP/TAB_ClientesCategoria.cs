/*
 * Client category entity with an integer key, a description and the price-table assignment rules
 * that reference it.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ClientesCategoria
    {
        public TAB_ClientesCategoria()
        {
            // Starts as an empty set, so rules can be added to a new instance without a null
            // check.
            this.TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente = new HashSet<TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente>();
        }

        public int Cod { get; set; }
        public string Descricao { get; set; }

        public virtual ICollection<TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente> TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente { get; set; }
    }
}
