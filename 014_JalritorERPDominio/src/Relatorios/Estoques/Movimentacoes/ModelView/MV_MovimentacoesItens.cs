/*
 * Flat report row that combines note header, client, product, lot/grade, tax and classification
 * fields. Every property can be set except ValorUnitario. ValorUnitario is worked out on each read
 * from ValorTotal and QuantidadeLiquida, so it always matches the current pair. It has no backing
 * field, so field-based serialization does not carry it.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    [Serializable]
    public class MV_MovimentacoesItens
    {
        public int CodNotas { get; set; }
        /// <summary>
        /// Nullable, like CodProdutos and CodProdutosKitPai, so a row can lack an item, product or
        /// parent kit id. Readers must check HasValue before using the value.
        /// </summary>
        public int? CodNotasItens { get; set; }
        public int CodEmpresas { get; set; }
        public DateTime DataEmissao { get; set; }
        public DateTime DataCriacao { get; set; }
        public long NumeroNota { get; set; }
        public int CodClientes { get; set; }
        public string Cliente { get; set; }
        public bool TipoNota { get; set; }
        public string MensagemNota { get; set; }
        public string MotivoCancelamento { get; set; }
        public string CPFCNPJ { get; set; }
        public string Cidade { get; set; }
        public string EnderecoCliente { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public string NaturezaOperacao { get; set; }
        public int CodFuncionarios { get; set; }
        public string Funcionario { get; set; }
        public int? CodProdutos { get; set; }
        public int? CodProdutosKitPai { get; set; }
        public string Referencia { get; set; }
        public string Produto { get; set; }
        public string ProdutoGradeLote { get; set; }
        public string UnidadeVenda { get; set; }
        public decimal? PesoLiquido { get; set; }
        public decimal? PesoBruto { get; set; }
        public string NCM { get; set; }
        public bool ControlaLote { get; set; }
        public bool ControlaGrade { get; set; }
        public decimal? QuantidadeLiquida { get; set; }
        /// <summary>
        /// Uses lifted decimal division. ValorTotal 150 with QuantidadeLiquida 3 gives 50. A
        /// quantity of 0 is replaced by 1, so the result is 150 and no DivideByZeroException is
        /// thrown. A null quantity fails the == 0 test, and the division then yields null.
        /// </summary>
        public decimal? ValorUnitario { get { return (ValorTotal / (QuantidadeLiquida == 0 ? 1 : QuantidadeLiquida)); } }
        /// <summary>
        /// Together with QuantidadeLiquida, this is one of the two inputs to ValorUnitario, so
        /// setting it changes that result at once.
        /// </summary>
        public decimal ValorTotal { get; set; }
        public decimal ValorContabil { get; set; }
        public int CodPlanoContas { get; set; }
        public int CodClientesInscricoes { get; set; }
        public string Estado { get; set; }
        public int CodCidades { get; set; }
        public int CodTipologia { get; set; }
        public int CodClientesAtividades { get; set; }
        public int CodCategorias { get; set; }
        public int CodProdutosGrupos { get; set; }
        public string Grupo { get; set; }
        public int CodProdutosMarcas { get; set; }
        public string Marca { get; set; }
        public string Lote { get; set; }
        public string Grade { get; set; }
        public int CodCulturas { get; set; }
        public int CodFuncionariosAuxiliar { get; set; }
        public string Especie { get; set; }
        public string Serie { get; set; }
        public string CFOP { get; set; }
        public string CST { get; set; }
        public byte PisCofins { get; set; }
        public string Situacao { get; set; }
        public string EmissaoPropria { get; set; }
        public bool TipoPessoa { get; set; }
        public bool Associado { get; set; }
        public int CodTerminal { get; set; }
        public int SafraNota { get; set; }
        public int SafraItem { get; set; }
        public int CodTransportadores { get; set; }
        public int CodClientesEnderecos { get; set; }
        public string ObservacoesNF { get; set; }
        public int CodProdutosPrecosTipos { get; set; }
        public string TabelaPreco { get; set; }
        public bool TemLoteGrade { get; set; }
        public int CodClientesCanal { get; set; }
        public string Categoria { get; set; }
        public string GrupoSimilaridade { get; set; }
    }
}
