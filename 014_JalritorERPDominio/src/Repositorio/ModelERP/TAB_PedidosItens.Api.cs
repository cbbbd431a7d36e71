// Members of TAB_PedidosItens that the mobile API's orders read; the map leaves them to EF's
// conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PedidosItens
    {
        /// <summary>
        /// The crop the item is sold for (agrochemical prescriptions).
        /// </summary>
        public int? CodCulturas { get; set; }
    }
}
