namespace Jalritor.Integracoes.CobrancaPix.Entidades
{
    /// <summary>
    /// The integrator that carries the Pix calls on the bank's behalf.
    /// </summary>
    public enum TipoIntegradorCobrancaPix
    {
        ModoBank
    }
}
