namespace Jalritor.ERP.Dominio.Relatorios.ContratosModelos
{
    /// <summary>
    /// The attended items of one contract summed up for its template: total quantity and the
    /// quantity-weighted average value.
    /// </summary>
    public class MV_ContratoItensAtendidos
    {
        public decimal? Quantidade { get; set; }
        public decimal? ValorMedio { get; set; }
    }
}
