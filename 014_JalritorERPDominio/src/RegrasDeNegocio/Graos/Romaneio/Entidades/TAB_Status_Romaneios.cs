namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio.Entidades
{
    /// <summary>
    /// Decision stored in TAB_Romaneios.Status (a byte) once a weighing ticket is closed: the
    /// royalty write-off checks pick approved, refused and cancelled tickets. 0 (no value) is a
    /// ticket still open.
    /// </summary>
    public enum TAB_Status_Romaneios : byte
    {
        Aprovado = 1,
        Reprovado = 2,
        Cancelado = 3
    }
}
