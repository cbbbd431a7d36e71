/*
 * One city code returned by Mapa's company-city query.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Mapa.ModelView
{
    public class MV_CidadesEmpresas
    {
        public int CodCidadesEmpresas { get; set; }
    }
}
