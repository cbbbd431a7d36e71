namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Entidades
{
    /// <summary>
    /// Input for Copiar. CodProdutos is used as the key of the formulation being copied.
    /// </summary>
    public class MV_CopiarFormulacoes
    {
        /// <summary>
        /// Codigo do produto origem.
        /// </summary>
        public int CodProdutos { get; set; }

        /// <summary>
        /// Descrição da nova fórmula.
        /// </summary>
        public string Descricao { get; set; }

        /// <summary>
        /// Código dos produtos destino.
        /// </summary>
        public int CodProdutosDestino { get; set; }
    }
}
