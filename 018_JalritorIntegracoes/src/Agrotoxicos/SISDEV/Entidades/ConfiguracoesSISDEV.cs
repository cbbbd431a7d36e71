/*
 * Derives the SISDEV base URL and the Basic credential token from TipoAmbiente. A value of 1
 * selects the first branch of each property; any other value, the default 0 included, selects the
 * second.
 */
using System;
using System.Text;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Entidades
{
    class ConfiguracoesSISDEV
    {
        public byte TipoAmbiente { get; set; }

        public string Token
        {
            get
            {
                // The token is the Base64 of an ASCII user:password pair and is rebuilt on every
                // read.
                if (TipoAmbiente == 1)
                    return Convert.ToBase64String(Encoding.ASCII.GetBytes("USUARIO_PRODUCAO:SENHA_PRODUCAO"));
                else
                    return Convert.ToBase64String(Encoding.ASCII.GetBytes("USUARIO_HOMOLOGACAO:SENHA_HOMOLOGACAO"));
            }
        }

        public string UrlBase
        {
            get
            {
                if (TipoAmbiente == 1)
                    return "https://sistemas.indea.mt.gov.br/SISDEV/ws";
                else
                    return "http://jao.cepromat.mt.gov.br:8580/SISDEV/ws";
            }
        }

    }
}
