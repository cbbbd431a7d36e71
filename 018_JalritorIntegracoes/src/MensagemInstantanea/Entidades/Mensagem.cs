using System;

namespace Jalritor.Integracoes.MensagemInstantanea.Entidades
{
    /// <summary>
    /// Record of a sent or queued message.
    /// </summary>
    public class Mensagem
    {
        public string Remetente { get; set; }
        public string Telefone { get; set; }
        public string Texto { get; set; }
        public DateTime HorarioEnvio { get; set; }
        public int ID { get; set; }
    }
}
