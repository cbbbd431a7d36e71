/*
 * Plain record for one duplicata, linked to its parent by IdNFe. The amount is a decimal, but the
 * due date is a string, so its format is left to whoever sets it.
 */
using Jalritor.NF_e;

namespace Jalritor.NF_e.Entidade
{
    public class NFeDuplicata : IEntidade
    {
        /// <summary>
        /// Chave da TabelaNF
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// Chave da TbNFeCabecalho
        /// </summary>
        public int IdNFe { get; set; }
        public string Dup_NumeroDuplicata { get; set; }
        public decimal Dup_ValorDuplicata { get; set; }
        public string Dup_DataVencimento { get; set; }
        public int Dup_FormaPagamento { get; set; }
        public string Dup_CondicaoPagamento { get; set; }
    }
}
