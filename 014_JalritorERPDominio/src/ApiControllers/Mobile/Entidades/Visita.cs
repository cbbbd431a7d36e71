/*
 * Holds one visit record: city, customer, channel, visit-type, crop and employee codes, free text,
 * odometer readings, dates, check-in and check-out times, a TrackingPoint and a list of
 * VisitaImagem. Nullable members such as CodClientes, KmInicial and DataVisita may be absent, and
 * reference-typed members start null. Its one static helper turns a SituacaoVisita value into a
 * single-letter code.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class Visita
    {
        public int Cod { get; set; }
        public int CodMobile { get; set; }
        public int CodCidades { get; set; }

        public int? CodClientes { get; set; }

        public int CodClientesCanal { get; set; }

        public int CodClientesVisitasTipos { get; set; }
        public int CodCulturas { get; set; }

        public int CodFuncionario { get; set; }

        public string Endereco { get; set; }

        public string Telefone { get; set; }

        public string ObjetivoVisita { get; set; }

        public string Observacoes { get; set; }

        public string MotivoCancelamento { get; set; }

        public bool PossuiAcesso { get; set; }

        public int? PontoRastreamento { get; set; }

        public int? KmInicial { get; set; }

        public int? KmFinal { get; set; }

        public DateTime Data { get; set; }

        public DateTime? DataVisita { get; set; }

        public DateTime DataLancamento { get; set; }

        public StatusVisita Status { get; set; }

        public SituacaoVisita? Situacao { get; set; }

        public DateTime? CheckIn { get; set; }

        public DateTime? CheckOut { get; set; }

        public TrackingPoint Rastreamento { get; set; }

        public DateTime? DataUltimaAlteracao { get; set; }

        public int CodSituacao { get; set; }

        public string DescricaoCliente { get; set; }

        public List<VisitaImagem> Imagens { get; set; }

        /// <summary>
        /// Works only from its argument, never from an instance's Situacao or CodSituacao. Null and
        /// SituacaoVisita.Normal both map to "N". Every other value, including a number cast to the
        /// enum that names no member, falls to default and maps to "C".
        /// </summary>
        public static string ConverteSituacao(SituacaoVisita? situacao)
        {
            if (!situacao.HasValue)
                return "N"; //normal

            switch (situacao)
            {
                case SituacaoVisita.Normal:
                    return "N";
                default:
                    return "C";
            }
        }
        public string DescricaoClienteConsulta { get; set; }
        public string NomeFantasiaClienteConsulta { get; set; }
        public string CPFCNPJClienteConsulta { get; set; }

    }
}
