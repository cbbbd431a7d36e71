namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // Fiscal columns of the customer read by the sales tax calculation and written by GravarCliente.
    public partial class TAB_Clientes
    {
        /// <summary>0 (or null) not an ICMS contributor, 1 contributor.</summary>
        public byte? ContribuinteICMS { get; set; }
        /// <summary>Tax regime of the customer: 1 Simples Nacional, 2 Lucro Presumido, 3 Lucro Real, 4 MEI; 0 or null not given.</summary>
        public int? OptantePeloSimples { get; set; }
    }
}
