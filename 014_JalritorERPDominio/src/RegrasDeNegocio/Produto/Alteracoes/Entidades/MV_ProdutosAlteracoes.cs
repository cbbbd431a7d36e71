using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Alteracoes.Entidades
{
    /// <summary>
    /// Entidade de domínio utilizada para transportar informações entre classes de domínio e view
    /// </summary>
    public class MV_ProdutosAlteracoes
    {
        /// <summary>
        /// Codigo 
        /// </summary>
        public int Cod { get; set; }

        /// <summary>
        /// DescricaoAnterior 
        /// </summary>
        public string DescricaoAnterior { get; set; }

        /// <summary>
        /// CodProdutos 
        /// </summary>
        public int CodProdutos { get; set; }

        /// <summary>
        /// DataInicial 
        /// </summary>
        public DateTime DataInicial { get; set; }

        /// <summary>
        /// DataFinal 
        /// </summary>
        public DateTime DataFinal { get; set; }

        /// <summary>
        /// DataSped 
        /// </summary>
        public DateTime? DataSped { get; set; }
    }
}
