/*
 * Serializable view model carrying a product's editable fields; GravarProdutos copies a subset of
 * them onto the matching TAB_Produtos row. Fields such as Descricao, Texto, Observacoes, Marca and
 * CodClientes are not copied there. The two weights also have read-only formatted strings,
 * computed each time they are read.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Manutencoes.Entidades
{
    using Evvavex.Util;
    using System;
    using System.Collections.Generic;

    [Serializable]
    public class MV_Produtos
    {
        public int Cod { get; set; }

        public string Descricao { get; set; }

        public string UnidadeVenda { get; set; }

        public string UnidadeCompra { get; set; }

        public string NCM { get; set; }

        public string Referencia { get; set; }

        /// <summary>
        /// Nullable here; GravarProdutos stores null as 0.
        /// </summary>
        public int? CodProdutosCategoriasFiscal { get; set; }

        public int CodProdutosCategorias { get; set; }

        public string GrupoSimilaridade { get; set; }

        public int CodProdutosGrupos { get; set; }

        public int CodProdutosMarcas { get; set; }

        public decimal PesoBruto { get; set; }

        /// <summary>
        /// Formats PesoBruto through FormatHelper.Valor with the arguments 2 and 2; there is no
        /// setter.
        /// </summary>
        public string PesoBrutoFormatado
        {
            get
            {
                return FormatHelper.Valor(this.PesoBruto, 2, 2);
            }
        }

        public decimal PesoLiquido { get; set; }

        public string PesoLiquidoFormatado
        {
            get
            {
                return FormatHelper.Valor(PesoLiquido, 2, 2);
            }
        }

        /// <summary>
        /// Written to the entity as a byte via ConversorHelper.Byte.
        /// </summary>
        public bool PermiteVendaFracionada { get; set; }

        public string DescricaoReduzida { get; set; }

        public string Marca { get; set; }

        public string Texto { get; set; }

        public string Observacoes { get; set; }

        public string PrincipioAtivo { get; set; }

        public bool Ativo { get; set; }

        public string CertificadoInmetro { get; set; }

        public DateTime? ValidadeCertificadoInmetro { get; set; }

        public decimal? AliquotaImpostoImportacao { get; set; }

        /// <summary>
        /// Not initialised, so it is null until set.
        /// </summary>
        public List<int> CodClientes { get; set; }

    }
}
