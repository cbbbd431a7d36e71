namespace Jalritor.Integracoes.ConciliadorasCartoes.Conciltec.Model
{
    /// <summary>
    /// One entry of the payment query's "value" list; no field of it is read yet.
    /// </summary>
    internal class Value
    {
    }
}
