/*
 * Fetches tax classification rows for a client, passing the last integration date. Buscar reads
 * the RetornoApi envelope and deserializes its Objeto into MV_ClassificacaoTributaria rows.
 */
using Jalritor.Util.API;
using System;
using Jalritor.Util.AppPortal;
using System.Collections.Generic;
using Jalritor.Util.AppPortal.Tributacao.Entidades;

namespace Jalritor.Util.AppPortal.Tributacao
{
    public class IntegrarClassificacaoTributaria : UrlAppPortal
    {
        public IntegrarClassificacaoTributaria() : base(true)
        {
        }

        public List<MV_ClassificacaoTributaria> Buscar(int codigoCliente, DateTime dataUltimaIntegracao)
        {
            try
            {
                // Unlike the Agrotoxico clients, the token and connection are built on each call
                // from codigoCliente.
                string token = new TokenInterno().GerarTokenPortal(codigoCliente);

                Comunicacao comunicacao = new Comunicacao(base.UrlApiAppPortal, base.UrlTributacao_ClassificacaoTributaria).asAuthenticationHeaderBasic(token);

                var parametros = new Dictionary<string, object>();
                // Formatted as yyyy-MM-dd with the invariant culture, so the time of day is
                // dropped and the machine's culture does not matter.
                parametros.Add("dataUltimaIntegracao", dataUltimaIntegracao.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture));

                string jsonRetornado = comunicacao.GetAsync(parametros);

                API.Entidades.RetornoApi retorno = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<API.Entidades.RetornoApi>(jsonRetornado);

                // This error is rethrown by the catch with the same message. A null Objeto returns
                // null rather than an empty list.
                if (!String.IsNullOrEmpty(retorno.Erro))
                    throw new Exception(retorno.Erro);

                if (retorno.Objeto == null)
                    return null;

                return Evvavex.Serialization.Json.JsonHelper.DeserializeObjectList<MV_ClassificacaoTributaria>(retorno.Objeto.ToString());
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex.InnerException);
            }
        }
    }
}
