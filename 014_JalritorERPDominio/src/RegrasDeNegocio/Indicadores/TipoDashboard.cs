namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum TipoDashboard
    {
        Todos,
        Favoritos,
        NaoFavoritos
    }
}
