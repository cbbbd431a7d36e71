/*
 * Data for one contact in the chat list. ChatComponente fills it, renders it as HTML and
 * serializes it as JSON.
 */
using Jalritor.Util;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.UI.Entidades
{
    public class DadosContato
    {
        public int Cod { get; set; }

        public string Nome { get; set; }

        public string UltimaMensagem { get; set; }

        public DateTime DataUltimaMensagem { get; set; }

        public string ImagemPerfil { get; set; }

        public TipoReceptorMensagem TipoContato { get; set; }

        public IEnumerable<MensagemContato> Mensagens { get; set; }
    }
}
