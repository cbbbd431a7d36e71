/*
 * Asks the portal for a client's license. Verificar posts the application, the serial, and the SQL
 * Server version and size as JSON, then returns the license text or throws the server's error.
 * When the call itself fails, it applies a five-day grace period.
 */
using Jalritor.Util;
using Jalritor.Util.API;
using Jalritor.Util.AppPortal;
using Jalritor.Util.API.Entidades;
using System;

using Evvavex.Serialization.Json;
using Evvavex.Cryptography;

namespace Jalritor.Util.AppPortal
{
    public class VerificaLicenca : UrlAppPortal
    {
        public VerificaLicenca() : base(true)
        {
        }

        public string Verificar(DateTime dataUltimaVerificacaoLicenca, int codigoCliente, Aplicativo aplicativo, string serial, string sqlServerVersion, int sqlServerSize) {

            string msgErro = string.Empty;
            string licenca = string.Empty;

            try
            {
                string token = new TokenInterno().GerarTokenPortal(codigoCliente);

                Comunicacao comunicacao = new Comunicacao(base.UrlApiAppPortal, base.UrlLicenca).asAuthenticationHeaderBasic(token);

                // SerialSqlServer is always sent empty; Versao and Tamanho carry the SQL Server
                // values.
                var dados = new { 
                    Aplicativo = (int)aplicativo,
                    Serial = serial,
                    SerialSqlServer = string.Empty,
                    Versao = sqlServerVersion,
                    Tamanho = sqlServerSize
                };

                string jsonRetornado = comunicacao.PostJsonAsync(JsonHelper.SerializeObject(dados));

                RetornoApi retorno = JsonHelper.DeserializeObject<RetornoApi>(jsonRetornado);
                // A server Erro is thrown after the try, outside the grace period. A null Objeto
                // throws inside the try and is treated as a failed call.
                if (!string.IsNullOrEmpty(retorno.Erro))
                    msgErro = retorno.Erro;
                else
                    licenca = retorno.Objeto.ToString();
            }
            catch (Exception ex)
            {
                // Failures are ignored, and an empty string is returned, while the last
                // verification is at most five days old. For example, a check six days ago gives
                // this fixed message instead.
                if (dataUltimaVerificacaoLicenca.AddDays(5) < DateTime.Now)
                    msgErro = "Erro Interno, serviço indisponível [Não foi possível verificar a licença, verifique sua conexão com a internet ou entre em contato com o suporte]";
            }

            if (!string.IsNullOrEmpty(msgErro))
                throw new Exception(msgErro);

            return licenca;
        }
    }
}
