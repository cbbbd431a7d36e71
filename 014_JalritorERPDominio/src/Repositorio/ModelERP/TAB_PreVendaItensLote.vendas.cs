/*
 * Adds the lot identifier to pre-sale item lot rows.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PreVendaItensLote
    {
        public string Lote { get; set; }
    }
}
