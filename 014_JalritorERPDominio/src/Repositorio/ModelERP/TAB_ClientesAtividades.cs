/*
 * Client activity entity with an integer key, a description and a collection of linked integration
 * records.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ClientesAtividades
    {
        public TAB_ClientesAtividades()
        {
            // Starts as an empty set, so a new instance never exposes a null collection.
            this.TAB_ClientesAtividadesIntegracoes = new HashSet<TAB_ClientesAtividadesIntegracoes>();
        }

        public int Cod { get; set; }
        public string Descricao { get; set; }

        public virtual ICollection<TAB_ClientesAtividadesIntegracoes> TAB_ClientesAtividadesIntegracoes { get; set; }
    }
}
