namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ClientesAtividadeFiscal
    {
        /// <summary>Customers of this fiscal activity buy as final consumers.</summary>
        public bool? ConsumidorFinal { get; set; }
    }
}
