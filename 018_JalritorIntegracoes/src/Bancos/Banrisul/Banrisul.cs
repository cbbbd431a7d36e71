/*
 * Passes boleto registration and write-off to a new Banrisul Boleto built on the stored
 * Configuracao for each call. No token or Boleto state lasts between calls, but changes that
 * Boleto writes into the shared Configuracao, such as the "apidev" beneficiary code, do stay.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Configuracao = Jalritor.Integracoes.Bancos.Entidades.Configuracao;

namespace Jalritor.Integracoes.Bancos.Banrisul
{
    sealed class Banrisul
    {
        Configuracao _configuracao { get; set; }

        internal Banrisul(Configuracao configuracao)
        {
            _configuracao = configuracao;
        }

        internal Entidades.Boleto GerarBoleto(Entidades.Boleto boleto)
        {
            return new Boleto(_configuracao).Gerar(boleto);
        }

        internal string CancelarBoleto(Entidades.BoletoCancelamento boletoCancelamento)
        {
            return new Boleto(_configuracao).Baixar(boletoCancelamento);
        }
    }
}
