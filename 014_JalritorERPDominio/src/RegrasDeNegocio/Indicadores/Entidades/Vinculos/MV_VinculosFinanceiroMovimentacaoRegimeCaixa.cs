namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades.Vinculos
{
    /// <summary>
    /// Which tables a cash-basis financial indicator's query has to join.
    /// </summary>
    public class MV_VinculosFinanceiroMovimentacaoRegimeCaixa
    {
        public bool VincularCentroDeCusto { get; set; }
    }
}
