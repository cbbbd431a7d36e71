/*
 * Holds the filter choices for the customers' financial position report as plain settable
 * properties with no logic. Nothing is initialized, so the lists stay null, the numbers stay 0 and
 * the dates stay DateTime.MinValue until a caller sets them.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CentrosCusto.Entidades;
using Jalritor.Util;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.Financeiro.PosicaoFinanceiraClientes
{
    /// <summary>
    /// Classe que contém os filtros utilizados no relatório de Posição Financeira dos Clientes.
    /// </summary>
    public class FiltrosPosicaoFinanceiraClientes
    {
        public string AnaliseAdiantamentos { get; set; }

        public int AgruparEntradaSaida { get; set; }

        /// <summary>
        /// Holds cost center entities, while DescricaoCentrosCusto is a separate string that
        /// nothing here keeps in step with this list.
        /// </summary>
        public List<MV_CentrosCusto> CentrosCusto { get; set; }

        public List<string> Clientes { get; set; }

        public List<int> CodClientes { get; set; }

        public List<int> CodEmpresas { get; set; }

        public List<int> CodNaturezaOperacao { get; set; }

        public string DescricaoCentrosCusto { get; set; }

        /// <summary>
        /// No check here ensures that DataInicial is not later than DataFinal.
        /// </summary>
        public DateTime DataInicial { get; set; }

        public DateTime DataFinal { get; set; }

        public List<string> Empresas { get; set; }

        public ModoImpressao ModoImpressao { get; set; }

        public bool MostrarResumoCheques { get; set; }

        public int Tipo { get; set; }

        public int Ordem { get; set; }
    }
}
