namespace Jalritor.Integracoes.Bancos
{
    /// <summary>
    /// Base of the error answers of the banks' boleto APIs (Asaas, Caixa, Safra). Each shape
    /// writes its own GeraMensagemErro; this one has no text of its own.
    /// </summary>
    public abstract class BoletoResponseErrorGenerico
    {
        public string GeraMensagemErro()
        {
            return string.Empty;
        }
    }
}
