/*
 * Flat record for one message as shown back to a user: its key, sender name and code, subject,
 * send time, text, read flag and mailbox.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Mensagens.Entidades
{
    public class MV_ConsultaMensagem
    {
        public int Cod { get; set; }
        public string Remetente { get; set; }
        public int CodUsuariosRemetente { get; set; }
        public string Assunto { get; set; }
        public DateTime DataEnvio { get; set; }
        public string Texto { get; set; }
        public bool Lida { get; set; }
        public TipoCaixaMensagem TipoCaixaMensagem { get; set; }
    }
}
