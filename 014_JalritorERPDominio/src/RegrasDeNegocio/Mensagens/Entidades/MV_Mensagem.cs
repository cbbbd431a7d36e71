/*
 * Holds one message's data with no behaviour: who sent it and to whom, its subject and text, when
 * it was sent and read, and its mailbox type.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Mensagens.Entidades
{
    public class MV_Mensagem
    {
        public int Cod { get; set; }
        public int? CodUsuariosDestinatario { get; set; }
        public int CodUsuariosRemetente { get; set; }
        public string EmailDestinatarios { get; set; }
        public string Assunto { get; set; }
        public string Texto { get; set; }
        public DateTime DataEnvio { get; set; }
        public bool Lida { get; set; }
        public DateTime? DataLeitura { get; set; }
        public Repositorio.ModelERP.TipoCaixaMensagem TipoCaixaMensagem { get; set; }
    }
}
