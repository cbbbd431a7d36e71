/*
 * Client contact data for messaging: code, name, e-mail, phones and an optional birthday.
 * Telefones stays null until assigned, because there is no constructor.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas.Entidades
{
    public class MV_EnvioMensagensDadosClientes
    {
        public int CodClientes { get; set; }
        public DateTime? DataAniversario { get; set; }
        public string DescricaoClientes { get; set; }
        public string Email { get; set; }
        public List<string> Telefones { get; set; }
    }
}
