/*
 * Carries Status, StatusPix and MensagemRetorno, each set independently by the caller.
 */
namespace Jalritor.Integracoes.Bancos.Entidades
{
    public class RealizarDevolucaoPixRetorno
    {
        public string Status { get; set; }

        public Util.StatusPix StatusPix { get; set; }

        public string MensagemRetorno { get; set; }
    }
}
