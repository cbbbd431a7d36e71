/*
 * Holds product search filters: free text, NCM, reference, brand, client and a list of group
 * codes. The constructor starts the group list empty, so callers can add to it without a null
 * check.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Manutencoes.Entidades
{
    using System.Collections.Generic;

    public class MV_Filtros
    {
        public MV_Filtros()
        {
            this.CodProdutosGrupos = new List<int>();
        }

        public string Pesquisa { get; set; }

        public string NCM { get; set; }

        public string Referencia { get; set; }

        public List<int> CodProdutosGrupos { get; set;}

        public int CodProdutosMarcas { get; set; }

        public int CodClientes { get; set; }
    }
}
