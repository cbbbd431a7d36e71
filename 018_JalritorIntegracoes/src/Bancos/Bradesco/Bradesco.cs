/*
 * Thin facade over Boleto: each call creates a new Boleto with the stored Configuracao, so that
 * configuration is the only state its calls share.
 */
using Jalritor.Integracoes.Bancos.Entidades;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Bradesco
{
    public class Bradesco
    {
        private Configuracao _configuracao;
        public Bradesco(Configuracao configuracao)
        {
            // ServicePointManager.SecurityProtocol is process-wide, so this sets TLS 1.2 for every
            // later connection in the process, and it runs again on each construction.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
            _configuracao = configuracao;
        }

        public Entidades.Boleto GerarBoleto(Entidades.Boleto boleto)
        {
            Boleto boleto1 = new Boleto(_configuracao);
            return boleto1.Gerar(boleto);
        }

        public List<ConsultarBoletoResponse> ConsultarBoleto()
        {
            return new Boleto(_configuracao).Consultar();
        }

        public string CancelarBoleto(BoletoCancelamento boletoCancelamento)
        {
            return new Boleto(_configuracao).Cancelar(boletoCancelamento);
        }
    }
}
