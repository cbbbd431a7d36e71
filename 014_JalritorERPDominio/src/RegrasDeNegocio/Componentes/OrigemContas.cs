namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    /// <summary>
    /// Which accounts a CRM account combo lists: the ERP's clients, or the CRM's own accounts.
    /// </summary>
    public enum OrigemContas
    {
        ClientesERP = 1,
        ContasCRM = 2
    }
}
