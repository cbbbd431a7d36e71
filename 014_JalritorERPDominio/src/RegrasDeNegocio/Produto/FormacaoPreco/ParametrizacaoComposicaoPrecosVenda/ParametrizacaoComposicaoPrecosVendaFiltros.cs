/*
 * Criteria for choosing products whose sale price composition is shown: groups, NCM, brand,
 * supplier, company, price type and free text.
 */
using Jalritor.Impostos;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.FormacaoPreco.ParametrizacaoComposicaoPrecosVenda
{
    public class ParametrizacaoComposicaoPrecosVendaFiltros
    {
        /// <summary>
        /// A list, so several groups can be given at once.
        /// </summary>
        public List<int> CodGrupos { get; set; }
        public string NCM { get; set; }
        public int CodMarcas { get; set; }
        public int CodFornecedores { get; set; }
        public int CodEmpresas { get; set; }
        public int CodProdutosPrecosTipos { get; set; }
        public string Pesquisa { get; set; }
    }
}
