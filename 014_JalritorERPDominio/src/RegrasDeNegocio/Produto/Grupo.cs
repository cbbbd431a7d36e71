using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    /// <summary>
    /// Product groups (TAB_ProdutosGrupos), which nest through CodGrupoPai.
    /// </summary>
    public class Grupo
    {
        private DataBaseEntities _db;

        public Grupo(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Every group below the given one: its children, their children and so on; the group
        /// itself is not in the list.
        /// </summary>
        public List<int> RetornaGruposFilhos(int codGrupo)
        {
            var grupos = _db.TAB_ProdutosGrupos.Select(x => new { x.Cod, x.CodGrupoPai }).ToList();
            var filhos = new List<int>();
            var pais = new Queue<int>();
            pais.Enqueue(codGrupo);

            while (pais.Count > 0)
            {
                int pai = pais.Dequeue();
                foreach (var grupo in grupos.Where(x => x.CodGrupoPai == pai && x.Cod != codGrupo && !filhos.Contains(x.Cod)))
                {
                    filhos.Add(grupo.Cod);
                    pais.Enqueue(grupo.Cod);
                }
            }

            return filhos;
        }
    }
}
