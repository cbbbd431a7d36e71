using System.Collections.Generic;
using Jalritor.Integracoes.Bancos.Entidades;

namespace Jalritor.Integracoes.Bancos.Caixa
{
    /// <summary>
    /// Entry point for Caixa: each call creates a new Boleto worker over the shared configuration.
    /// The worker issues and cancels slips; it has no query, so ConsultarBoleto lists no slips, as
    /// Bancos does for a bank without one.
    /// </summary>
    internal class Caixa
    {
        public Configuracao configuracao { get; private set; }

        public Caixa(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        public Entidades.Boleto GerarBoleto(Entidades.Boleto boleto)
        {
            return new Boleto.Boleto(configuracao).Gerar(boleto);
        }

        public string CancelarBoleto(BoletoCancelamento boletoCancelamento)
        {
            return new Boleto.Boleto(configuracao).Cancelar(boletoCancelamento);
        }

        public List<ConsultarBoletoResponse> ConsultarBoleto(Dictionary<string, object> filtros)
        {
            return new List<ConsultarBoletoResponse>();
        }
    }
}
