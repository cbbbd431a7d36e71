/*
 * What MontaMapa returns: the net revenue total and the comma-separated names of cities whose
 * geolocation failed.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Mapa.ModelView
{
    public class MV_DadosRetorno
    {
        public decimal FaturamentoTotal { get; set; }
        public string Erros { get; set; }
    }
}
