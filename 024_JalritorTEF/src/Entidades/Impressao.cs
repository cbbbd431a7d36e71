namespace Jalritor.TEF.Entidades
{
    /// <summary>
    /// Receipt texts handed back to the caller. Either via may be null when the manager sent none.
    /// </summary>
    public class Impressao
    {
        /// <summary>
        /// Via completa que será impresso em funções Administrativas.
        /// </summary>
        public string FirstVia { get; set; }
        /// <summary>
        /// Via reduzida (utilizada apenas em transações Evvavex e SiTef).
        /// </summary>
        public string SecondVia { get; set; }
    }
}
