/*
 * Describes one product's sale price composition. It pairs the same five decimal components used
 * in MV_FormacaoPreco, for a company and price type, with the product's descriptive data.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.FormacaoPreco.ParametrizacaoComposicaoPrecosVenda.Entidades
{
    public class MV_ParametrizacaoComposicaoPrecosVenda
    {
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public int CodEmpresas { get; set; }
        public int CodProdutosPrecosTipos { get; set; }
        public decimal ICMS { get; set; }
        public decimal PisCofins { get; set; }
        public decimal Comissao { get; set; }
        public decimal DespesasAdministrativas { get; set; }
        public decimal Margem { get; set; }
        /// <summary>
        /// Group, NCM, brand and supplier match the criteria held in
        /// ParametrizacaoComposicaoPrecosVendaFiltros.
        /// </summary>
        public int CodGrupos { get; set; }
        public string NCM { get; set; }
        public int CodMarcas { get; set; }
        public int CodFornecedores { get; set; }
        public string Referencia { get; set; }
        public string Grade { get; set; }
        /// <summary>
        /// Text, reduced description, notes, similarity group and active principle are plain
        /// product descriptors with no rules applied here.
        /// </summary>
        public string Texto { get; set; }
        public string DescricaoReduzida { get; set; }
        public string Observacoes { get; set; }
        public string GrupoSimilaridade { get; set; }
        public string PrincipioAtivo { get; set; }
        public bool Ativo { get; set; }
    }
}
