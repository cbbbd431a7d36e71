/*
 * Flat read model for listing missing items. It pairs each code with its display text (Empresa,
 * Usuario, Produto, Marca, Grade) and adds Referencia and current stock. Nothing shown here fills
 * it.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.ItensFaltantes.Entidades
{
    public class MV_ItensFaltantes
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public string Empresa { get; set; }
        public int CodProdutos { get; set; }
        public int CodProdutosGrupos { get; set; }
        /// <summary>
        /// Nullable here, while CodEmpresas is not, which is the reverse of the input model
        /// ItensFaltantes.
        /// </summary>
        public int? CodProdutosGradeTipo { get; set; }
        public int CodUsuarios { get; set; }
        public string Usuario { get; set; }
        public string Produto { get; set; }
        public string Unidade { get; set; }
        public decimal Quantidade { get; set; }
        public string Referencia { get; set; }
        public int CodMarcas { get; set; }
        public string Marca { get; set; }
        public decimal EstoqueAtual { get; set; }
        public String Grade { get; set; }
        public int CodFornecedores { get; set; }
    }
}
