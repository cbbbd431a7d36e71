namespace Jalritor.NFS_e
{
    /// <summary>
    /// How a city wants the values of the RPS written: as the layout does by default, or always
    /// with two decimal places.
    /// </summary>
    public enum QuantidadeCasasDecimais
    {
        SeguePadrao = 0,
        DuasCasasDecimais = 2
    }
}
