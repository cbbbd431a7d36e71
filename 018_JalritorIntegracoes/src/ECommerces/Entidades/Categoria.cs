/*
 * A store category node: CodCategoriaPai links a child to its parent by code, and CategoriasFilhas
 * holds the children, created empty so callers can add to it without a null check.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class Categoria
    {
        public Categoria()
        {
            CategoriasFilhas = new List<Categoria>();
        }

        public string Cod { get; set; }
        public string Descricao { get; set; }
        public bool Selecionado { get; set; }
        public string CodCategoriaPai { get; set; }
        public List<Categoria> CategoriasFilhas { get; set; }
    }
}
