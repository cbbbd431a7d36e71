namespace Jalritor.Util
{
    /// <summary>
    /// Stored as a byte. Values start at 1.
    /// </summary>
    public enum OrigemContato : byte
    {
        Cliente = 1,
        Funcionario = 2,
        Telefone = 3,
        Usuario = 4,
        Avulso = 5,
        // a message the ERP's automatic routines send on their own (financial alerts)
        ERP = 6,
    }
}
