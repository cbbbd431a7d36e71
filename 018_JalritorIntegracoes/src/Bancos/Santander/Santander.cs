/*
 * Entry point for Santander billing. The constructor sets TLS 1.2 for the whole process.
 * GerarBoleto and CancelarBoleto each build a new Boleto from the shared configuracao.
 * ConsultarBoleto always throws, because there is no batch lookup.
 */
using System.Collections.Generic;
using Jalritor.Integracoes.Bancos.Santander;
using Jalritor.Util.API.Entidades;

namespace Jalritor.Integracoes.Bancos.Santander
{
    public class Santander
    {
        private Integracoes.Bancos.Entidades.Configuracao _configuracao;

        public Santander(Integracoes.Bancos.Entidades.Configuracao configuracao)
        {
            this._configuracao = configuracao;

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
        }

        public Entidades.Boleto GerarBoleto(Entidades.Boleto boleto)
        {
            return new Boleto(this._configuracao).Gerar(boleto);
        }

        public string CancelarBoleto(Entidades.BoletoCancelamento boletoCancelamento)
        {
            return new Boleto(this._configuracao).Cancelar(boletoCancelamento);
        }
        public List<Entidades.ConsultarBoletoResponse> ConsultarBoleto(Dictionary<string, object> filtros)
        {
            throw new System.Exception("O Banco Santander não disponibiliza uma API para consulta de pagamentos de boletos em lote, dessa forma esse recurso não está disponível. Realize o procedimento via arquivo CNAB.");
        }

        /// <summary>
        /// Builds the headers every workspace and slip call needs. The token is read from
        /// configuracao.Autenticacao at call time, so a token must be stored there first; a null
        /// Autenticacao throws here.
        /// </summary>
        internal List<ParameterHeader> MontaParameterHeaders()
        {
            List<ParameterHeader> lstParametros = new List<ParameterHeader>();
            ParameterHeader parametro;

            parametro = new ParameterHeader();
            parametro.Name = "Authorization";
            // The stored token is used as is, with no check of its expiry.
            parametro.Value = "Bearer " + this._configuracao.Autenticacao.ChaveTransacao;
            lstParametros.Add(parametro);

            parametro = new ParameterHeader();
            parametro.Name = "X-Application-Key";
            parametro.Value = this._configuracao.DeveloperApplicationKey;
            lstParametros.Add(parametro);

            return lstParametros;
        }
    }
}
