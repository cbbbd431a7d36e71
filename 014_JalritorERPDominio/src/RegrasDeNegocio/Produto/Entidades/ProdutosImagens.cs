/*
 * Groups the Arquivo image files that belong to one product code.
 */
using static Jalritor.Util.UI.ArquivosHelper;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades
{
    public class ProdutosImagens
    {
        public int CodProdutos { get; set; }
        public List<Arquivo> Arquivos { get; set; }
    }
}
