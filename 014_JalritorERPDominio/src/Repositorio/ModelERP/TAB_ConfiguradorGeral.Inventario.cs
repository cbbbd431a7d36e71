// Members of TAB_ConfiguradorGeral that the tax inventory (Fiscal/Inventario) reads; the map leaves
// them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        /// <summary>
        /// The stock type the EFD ICMS/IPI inventory takes as the company's own stock; the
        /// inventory needs it set.
        /// </summary>
        public byte? TipoEstoqueProprioEFDICMSIPI { get; set; }

        /// <summary>
        /// Values a product with no cost at the inventory date at its current average cost instead
        /// of zero.
        /// </summary>
        public bool? ConsiderarCustoMedioAtualInventarioCustoRetroativoZero { get; set; }
    }
}
