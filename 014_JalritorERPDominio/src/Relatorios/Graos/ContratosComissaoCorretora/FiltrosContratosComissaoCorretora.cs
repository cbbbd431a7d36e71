/*
 * Carries the user's report choices: codes used by the query, matching display names used only in
 * the printed filter summary, the contract type code, and the analysis and print modes.
 */
using Jalritor.Util;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ContratosComissaoCorretora
{
    public class FiltrosContratosComissaoCorretora
    {
        /// <summary>
        /// An empty list adds no company restriction beyond the user's permissions.
        /// </summary>
        public List<int> CodEmpresas { get; set; }
        public List<string> Empresas { get; set; }
        public int CodClientesCorretora { get; set; }
        public string ClienteCorretora { get; set; }
        /// <summary>
        /// Vendedor é cliente com determinado cadastro
        /// </summary>
        public int CodVendedores { get; set; }
        public string Vendedor { get; set; }
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
        public string TipoContrato { get; set; }
        public string TipoContratoDescricao
        {
            get
            {
                if (TipoContrato == "C") return "Contrato(s) de Compra/CPR";
                else if (TipoContrato == "V") return "Contrato(s) de Venda";

                return "Todos";
            }
        }

        public TipoAnalise TipoAnalise { get; set; }
        public ModoImpressao ModoImpressao { get; set; }
    }
}
