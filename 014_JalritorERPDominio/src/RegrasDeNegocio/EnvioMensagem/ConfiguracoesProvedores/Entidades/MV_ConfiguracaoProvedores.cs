/*
 * View-model types for provider configurations. One is a filter holding an optional provider type.
 * The other is a flat model used both for listing and for saving, whose Provedor and Ambiente text
 * is derived from enum descriptions instead of being stored.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using TipoProvedor = Jalritor.Util.TipoProvedor;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesProvedores.Entidades
{
    public class MV_FiltrosConsulta
    {
        public MV_FiltrosConsulta(TipoProvedor? provedor = null)
        {
            Provedor = provedor;
        }

        /// <summary>
        /// A null value means the query does not filter by provider.
        /// </summary>
        public TipoProvedor? Provedor { get; set; }
    }

    public class MV_ConfiguracaoProvedores
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public bool EnvioSMSLongo { get; set; }
        public string Senha { get; set; }
        public TipoProvedor TipoProvedor { get; set; }
        public TipoAmbienteProvedor TipoAmbiente { get; set; }
        /// <summary>
        /// Read-only and recomputed on every read from TipoProvedor through EnumHelper, so it
        /// always follows the current enum value.
        /// </summary>
        public String Provedor { get => EnumHelper.RetornaDescricaoDoEnumerado(TipoProvedor, true); }
        /// <summary>
        /// Likewise derived on every read from TipoAmbiente, with no setter.
        /// </summary>
        public String Ambiente { get => EnumHelper.RetornaDescricaoDoEnumerado(TipoAmbiente, true); }
        public string Token { get; set; }
        public string Usuario { get; set; }
        public string PhoneNumberId { get; set; }
        public string WhatsappBusinessId { get; set; }
        public string AccessToken { get; set; }
        public string IdAplicativo { get; set; }
        public string RespostaPadrao { get; set; }
    }
}
