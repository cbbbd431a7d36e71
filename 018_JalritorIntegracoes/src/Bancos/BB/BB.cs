/*
 * A thin entry point for the bank's slip (boleto) operations: it holds one Configuracao and hands
 * each request to a new Boleto worker built from it. Issuing, cancelling and listing slips are all
 * delegated this way, so no state is kept between calls except the shared configuration.
 */
using Jalritor.Integracoes.Bancos.BB.Model;
using Jalritor.Integracoes.Bancos.Entidades;
using System.Collections.Generic;
using System.Net;
using Jalritor.Integracoes.Bancos.Pix;

namespace Jalritor.Integracoes.Bancos.BB
{
    public class BB
    {
        public Configuracao configuracao { get; private set; }

        public BB(Configuracao configuracao)
        {
            // Turning on TLS 1.2 here changes ServicePointManager for the whole process, not just
            // this instance, and only when a Pix base URL is set. A null configuracao fails at
            // this line with a NullReferenceException.
            if (configuracao.BaseURLPix != null)
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            }
            this.configuracao = configuracao;
        }

        public Jalritor.Integracoes.Bancos.Entidades.Boleto GerarBoleto(Jalritor.Integracoes.Bancos.Entidades.Boleto boleto)
        {
            return new Jalritor.Integracoes.Bancos.BB.Boleto(configuracao).Gerar(boleto);
        }

        public string CancelarBoleto(BoletoCancelamento boletoCancelamento)
        {
            return new Jalritor.Integracoes.Bancos.BB.Boleto(configuracao).Cancelar(boletoCancelamento);
        }

        public List<Jalritor.Integracoes.Bancos.Entidades.ConsultarBoletoResponse> ConsultarBoleto(Dictionary<string, object> filtros)
        {
            return new Jalritor.Integracoes.Bancos.BB.Boleto(configuracao).Consultar(filtros);
        }
    }
}
