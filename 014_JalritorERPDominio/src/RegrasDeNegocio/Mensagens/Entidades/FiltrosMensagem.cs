/*
 * Holds search criteria for messages: a text term, send date, sender user code and a mailbox type
 * that may be left null.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Mensagens.Entidades
{
    public class FiltrosMensagem
    {
        public string Pesquisa { get; set; }
        public DateTime DataEnvio { get; set; }
        public int CodUsuariosRemetente { get; set; }
        public TipoCaixaMensagem? TipoCaixaMensagem { get; set; }

    }
}
