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

        /// <summary>
        /// The given group and every group above it (its parent, the parent's parent and so on),
        /// the group itself first; a rule set on any of them reaches the group.
        /// </summary>
        public List<int> RetornaGruposPai(int codGrupo)
        {
            var grupos = _db.TAB_ProdutosGrupos.Select(x => new { x.Cod, x.CodGrupoPai }).ToList();
            var linha = new List<int>();
            int? atual = codGrupo;

            while (atual.HasValue && atual.Value > 0 && !linha.Contains(atual.Value))
            {
                linha.Add(atual.Value);
                atual = grupos.Where(x => x.Cod == linha[linha.Count - 1]).Select(x => x.CodGrupoPai).FirstOrDefault();
            }

            return linha;
        }

        /// <summary>
        /// The group's description led by those of the groups above it, from the top down
        /// ("TOP / MIDDLE / GROUP"); null when the group does not exist.
        /// </summary>
        public string RetornaGruposDescricaoCompleta(int codGrupo)
        {
            var linha = RetornaGruposPai(codGrupo);
            var descricoes = _db.TAB_ProdutosGrupos.Where(x => linha.Contains(x.Cod)).Select(x => new { x.Cod, x.Descricao }).ToList();
            if (descricoes.Count == 0)
                return null;

            linha.Reverse();
            return string.Join(" / ", linha.Select(cod => descricoes.Where(x => x.Cod == cod).Select(x => x.Descricao).FirstOrDefault()).Where(x => x != null));
        }
    }
}
