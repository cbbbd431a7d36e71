namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ClientesInscricoes
    {
        /// <summary>State registration (IE) of this address of the customer.</summary>
        public string Inscricao { get; set; }
    }
}
