namespace Jalritor.Util.UI
{
    /// <summary>
    /// Marks a class as an entity of the system, the kind of item the UI helpers bind to combos and
    /// lists and keep in the user's session.
    /// </summary>
    public interface IEntidade
    {
    }
}
