/*
 * Holds the filter values for state integration listings: the integration type, a numeric
 * situation code, company and technical-responsible codes, and a start and end date.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.IntegracoesEstaduais.Entidades
{
    public class Filtros
    {
        public Agrotoxicos.Enumerados.TipoIntegracao TipoIntegracao { get; set; }

        public int Situacao { get; set; }

        public int CodEmpresas { get; set; }

        public int CodResponsavelTecnico { get; set; }

        public DateTime DataInicio { get; set; }

        public DateTime DataFim { get; set; }
    }
}
