using System;
using System.Collections.Generic;
using Newtonsoft.Json;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// Product shape sent to the app. Imagens is null unless assigned and serializes as null.
    /// </summary>
    public class Produto
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string DescricaoReduzida { get; set; }
        public int CodProdutoGrupo { get; set; }
        public int CodProdutoMarca { get; set; }
        public string UnidadeVenda { get; set; }
        public string Marca { get; set; }
        public string Referencia { get; set; }
        public decimal EstoqueDisponivel { get; set; }
        /// <summary>
        /// Named PercDescontoMax here, while the price shapes use PercentualDescontoMaximo. The
        /// JSON keys differ, so keep each name as it is.
        /// </summary>
        public decimal PercDescontoMax { get; set; }
        public bool Ativo { get; set; }
        public bool PermiteVendaFracionada { get; set; }
        public decimal PercentualCorrecaoPreco { get; set; }
        public bool IntegrarLivroReceitaSiga { get; set; }
        public bool NaoConverterQuantidadeEmbalagem { get; set; }
        public decimal QuantidadeProdutosEmbalagem { get; set; }
        public decimal ConversorUnidadeVolumeEmbalagem { get; set; }
        public bool KitProdutos { get; set; }
        public bool ControlarGrade { get; set; }
        public bool ControlarLote { get; set; }
        public int CodProdutosGrade { get; set; }
        public string NCM { get; set; }
        public decimal PesoBruto { get; set; }
        public decimal PesoLiquido { get; set; }
        public decimal Cubagem { get; set; }
        public int CodExterno { get; set; }
        public string ObservacoesNF { get; set; }
        public decimal Altura { get; set; }
        public decimal Largura { get; set; }
        public decimal Comprimento { get; set; }
        public List<ProdutoImagem> Imagens { get; set; }
        /// <summary>
        /// Ignored by Newtonsoft.Json. PossuiAcesso below is still serialized.
        /// </summary>
        [JsonIgnore]
        public DateTime? DataUltimaAlteracao { get; set; }
        public bool PossuiAcesso { get; set; }
    }

#if PRODUTOPRECOTIPOEMPRESA_REPEAT // repeat of the class in ProdutoPrecoTipoEmpresa.cs, which builds
    /// <summary>
    /// Link row between a price table and a company, joined by their codes.
    /// </summary>
    public class ProdutoPrecoTipoEmpresa
    {
        public int Cod { get; set; }
        public int CodProdutoPrecoTipo { get; set; }
        public int CodEmpresa { get; set; }
    }
#endif
}
