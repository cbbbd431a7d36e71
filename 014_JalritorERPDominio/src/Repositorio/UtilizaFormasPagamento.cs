namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// How the notes record their payments (TAB_ConfiguradorGeral.UtilizaFormasPagamento): by
    /// titles only, or by forms of payment (cash, cheque, card, return, credits) beside the titles.
    /// </summary>
    public enum UtilizaFormasPagamento : byte
    {
        Titulos = 0,
        FormaPagamento = 1
    }
}
