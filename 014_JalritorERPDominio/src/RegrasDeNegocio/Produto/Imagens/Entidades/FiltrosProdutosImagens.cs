/*
 * Groups the inputs for product image operations: several integer codes, a flag and a list of
 * Arquivo items from ArquivosHelper.
 */
using static Jalritor.Util.UI.ArquivosHelper;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Imagens.Entidades
{
    public class FiltrosProdutosImagens
    {
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public int CodProdutosImagens { get; set; }
        public int CodECommerce { get; set; }

        public bool UtilizarSistema { get; set; }
        /// <summary>
        /// This list stays null unless a caller assigns it.
        /// </summary>
        public List<Arquivo> Arquivos { get; set; }
    }
}
