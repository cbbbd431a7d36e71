namespace Jalritor.ERP.Dominio.RegrasDeNegocio
{
    /// <summary>
    /// One broken rule found while validating an entity: the message shown to the user and the
    /// property (and panel) it points at.
    /// </summary>
    public class RegraInvalida
    {
        public string Mensagem { get; private set; }
        public string Propriedade { get; private set; }
        public int Painel { get; private set; }

        public RegraInvalida(string mensagem, string propriedade = "", int painel = 0)
        {
            Mensagem = mensagem;
            Propriedade = propriedade ?? string.Empty;
            Painel = painel;
        }

        public override string ToString()
        {
            return Mensagem;
        }
    }
}
