/*
 * Fetches one state's IBPT rows changed since a moment from the portal's NCM service. A token for
 * the client authenticates a basic-auth GET that carries the state and date. The reply is a
 * RetornoApi envelope: a filled Erro becomes an exception, a missing Objeto gives null, and
 * otherwise Objeto is read as the row list. Any failure is rethrown as a plain Exception holding
 * the original message and inner exception.
 */
using Jalritor.Util.API;
using System;
using System.Collections.Generic;

namespace Jalritor.Util.AppPortal
{
    /// <summary>
    /// The NCM codes with their approximate tax rates (IBPT table) of one state, as the portal
    /// holds them, when changed since the date given.
    /// </summary>
    public class IntegrarNCMIBPT : UrlAppPortal
    {
        /// <summary>
        /// Passing true selects the production portal address.
        /// </summary>
        public IntegrarNCMIBPT() : base(true)
        {
        }

        public class NCMIBPT
        {
            public string Chave { get; set; }
            public string NCM { get; set; }
            public string Descricao { get; set; }
            public string Tipo { get; set; }
            public string UF { get; set; }
            public decimal? AliquotaMunicipal { get; set; }
            public decimal? AliquotaEstadual { get; set; }
            public decimal? AliquotaFederal { get; set; }
            public decimal? AliquotaFederalImportacao { get; set; }
            public string Fonte { get; set; }
            public DateTime? DataUltimaAlteracao { get; set; }
        }

        /// <summary>
        /// The state's rows changed after dataUltimaConsulta. Returns null when the portal sends no
        /// object.
        /// </summary>
        public List<NCMIBPT> Buscar(int codigoCliente, string uf, DateTime dataUltimaConsulta)
        {
            try
            {
                string token = new TokenInterno().GerarTokenPortal(codigoCliente);

                Comunicacao comunicacao = new Comunicacao(base.UrlApiAppPortal, base.UrlTributacao_NCM).asAuthenticationHeaderBasic(token);

                var parametros = new Dictionary<string, object>();
                parametros.Add("uf", uf);
                // The date is sent with a 24-hour clock in invariant culture, so the query text
                // does not change with the machine's culture.
                parametros.Add("dataUltimaConsulta", dataUltimaConsulta.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture));

                string jsonRetornado = comunicacao.GetAsync(parametros);

                API.Entidades.RetornoApi retorno = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<API.Entidades.RetornoApi>(jsonRetornado);

                if (!String.IsNullOrEmpty(retorno.Erro))
                    throw new Exception(retorno.Erro);

                if (retorno.Objeto == null)
                    return null;

                return Evvavex.Serialization.Json.JsonHelper.DeserializeObjectList<NCMIBPT>(retorno.Objeto.ToString());
            }
            catch (Exception ex)
            {
                // The new exception carries only ex's message and inner exception, so callers see
                // a plain Exception whatever type was thrown.
                throw new Exception(ex.Message, ex.InnerException);
            }
        }
    }
}
