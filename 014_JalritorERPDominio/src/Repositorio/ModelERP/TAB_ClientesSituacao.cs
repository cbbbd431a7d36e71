/*
 * Holds one client status record (code, description, optional default marker, color) and links it
 * to the clients and price-table assignment rules that refer to it.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ClientesSituacao
    {
        public TAB_ClientesSituacao()
        {
            // Both collections start empty so a new instance can be added to without null checks,
            // until a setter replaces them.
            this.TAB_Clientes = new HashSet<TAB_Clientes>();
            this.TAB_RegrasAtribuicaoTabelasPrecoSituacao = new HashSet<TAB_RegrasAtribuicaoTabelasPrecoSituacao>();
        }
    
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public Nullable<int> SituacaoPadrao { get; set; }
        public string Cor { get; set; }
    
        public virtual ICollection<TAB_Clientes> TAB_Clientes { get; set; }
        public virtual ICollection<TAB_RegrasAtribuicaoTabelasPrecoSituacao> TAB_RegrasAtribuicaoTabelasPrecoSituacao { get; set; }
    }
}
