/*
 * Plain mutable holder of filter values with no logic beyond starting CodigosBoletos empty.
 */
using Jalritor.Boleto;
using Jalritor.Util.UI;
using System.Collections.Generic;
using System.Security.Policy;
using System.Web;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Remessas.Entidades
{
    public class MV_Filtros
    {
        public MV_Filtros()
        {
            // Callers can add codes without a null check, though the public setter may still
            // replace the list with null.
            CodigosBoletos = new List<int>();
        }

        public int CodEmpresas { get; set; }
        public int CodBancos { get; set; }
        public string Carteira { get; set; }
        public string TipoArquivo { get; set; }
        /// <summary>
        /// Dates stay strings, so no format or range is checked here.
        /// </summary>
        public string DataInicial { get; set; }
        public string DataFinal { get; set; }
        public int CodClientes { get; set; }
        public int CodTransportador { get; set; }
        public bool EnviarRemessaIntegracao { get; set; }
        public bool RotinasAutomaticas { get; set; }
        public int SequenciaArquivo { get; set; }
        public List<int> CodigosBoletos { get; set; }

    }
}
