/*
 * Decides which payment conditions the mobile app lists: all of them, or only those that match the
 * average term.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum MostrarCondicoesPagamentoMobile
    {
        [Description("Todas")]
        Todas = 1,

        [Description("Conforme Prazo Médio")]
        ConformePrazoMedio = 2
    }
}
