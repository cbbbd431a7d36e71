/*
 * Display row for one tax entry. It carries the editable amounts plus the product's Produto and
 * Referencia text for showing on screen. The note and user keys may be null, while the decimals
 * default to zero.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.Entidades
{
    public class MV_ConsultarNotasImpostosProvenienteDocumentoFiscal
    {
        public int Cod { get; set; }
        public int? CodNotas { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public string Referencia { get; set; }
        public decimal Aliquota { get; set; }
        public decimal ValorBase { get; set; }
        public decimal Valor { get; set; }
        public string CodigoAjuste { get; set; }
        public int? CodUsuarios { get; set; }
    }
}
