/*
 * Builds one fixed NFS-e for the factory tests, with provider and taker data, one service and its
 * ISS amounts. Each call returns a new instance, so a test can change its copy without affecting
 * other tests. Both the issuer's and the taker's municipality codes are set to
 * ServicoMunicipalLocal.Municipio. That is the city ServicoMunicipalLocal adds to the services
 * file, so a lookup by city reaches the local service.
 */
using System;
using System.Collections.Generic;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>An invoice of one service item, issued in the test city's homologation environment.</summary>
    internal static class NotaTeste
    {
        public static CAD_NFSe Nota()
        {
            // tipopAmbiente 2 is the same value as the Ambiente attribute on the city entry that
            // ServicoMunicipalLocal writes. The amounts agree with each other: base 1000 at rate 2
            // gives 1000 × 2 / 100 = 20 for ISSQN, and the net total equals the services total of
            // 1000.
            var nfse = new CAD_NFSe
            {
                NumeroNota = "55",
                CodEmpresas = 1,
                NumeroRPS = "55",
                SerieRPS = "NF",
                TipoRPS = 1,
                NumeroLote = "20261210",
                DataEmissao = new DateTime(2026, 12, 10, 9, 30, 0),
                tipopAmbiente = 2,
                Emi_CPF_CNPJ = "61099008000141",
                Emi_RazaoSocial = "PRESTADORA TESTE LTDA",
                Emi_Inscricao_Municipal = "12345",
                Emi_Logradouro = "Avenida Brasil",
                Emi_Numero = "2000",
                Emi_Complemento = "Sala 10",
                Emi_Bairro = "Zona 1",
                Emi_Municipio = "Maringa",
                Emi_Estado = "PR",
                Emi_CEP = "87013-000",
                Emi_Cod_EstadoIBGE = 41,
                Emi_Cod_MunicipioIBGE = ServicoMunicipalLocal.Municipio,
                Emi_NaturezaOperacao = "1",
                Emi_OptanteSimplesNacional = "2",
                Emi_RegimeEspecialTributacao = "1",
                Emi_CNAE = "6201501",
                Cli_CPF_CNPJ = "11222333000181",
                Cli_RazaoSocial = "TOMADORA TESTE SA",
                Cli_Inscricao_Municipal = "54321",
                Cli_Logradouro = "Rua das Flores",
                Cli_Complemento = "Sala 1",
                Cli_Numero = "100",
                Cli_Bairro = "Centro",
                Cli_Cod_Municipio = ServicoMunicipalLocal.Municipio,
                Cli_Municipio = "Maringa",
                Cli_Estado = "PR",
                Cli_CEP = "87000000",
                Cli_email = "tomadora@teste.com.br",
                Cli_Telefone = "(44) 3333-4444",
                Cod_Servico = "01.07",
                Cod_TributacaoMunicipio = "0107",
                IncidenciaISSQN = "D",
                ResponsavelRetencaoISSQN = "T",
                Valor_Total_Servicos = 1000m,
                Base_Calculo = 1000m,
                AliquotaISS = 2m,
                ISSQN = 20m,
                Valor_Total_Liquido = 1000m,
                MensagemAdicional = "",
                SituacaoInfo = "",
                CodigoCancelamento = 1,
                MotivoCancelamento = "Erro na emissao",
            };
            // The item list is assigned after the initializer. Its single item repeats the header
            // figures: quantity 1 × unit price 1000 gives ValorServico 1000, and ValorIssqn 20
            // matches the header's ISSQN.
            nfse.ItensNota = new List<CAD_NFSeItem>
            {
                new CAD_NFSeItem { DescricaoItem = "Suporte tecnico", Quantidade = 1, ValorUnitario = 1000m, ValorServico = 1000m, ValorIssqn = 20m }
            };
            return nfse;
        }
    }
}
