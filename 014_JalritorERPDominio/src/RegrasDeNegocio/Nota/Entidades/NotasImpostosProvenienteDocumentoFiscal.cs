/*
 * Editable tax row with the same keys and amounts as the display row, but without the product
 * text.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.Entidades
{
    public class NotasImpostosProvenienteDocumentoFiscal
    {
        /// <summary>
        /// Starts false unless a caller sets it.
        /// </summary>
        public bool Edit { get; set; }
        public int Cod { get; set; }
        public int? CodNotas { get; set; }
        public int CodProdutos { get; set; }
        public decimal Aliquota { get; set; }
        public decimal ValorBase { get; set; }
        public decimal Valor { get; set; }
        public string CodigoAjuste { get; set; }
        public int? CodUsuarios { get; set; }
    }
}
