/*
 * Carries the inputs for loading returns. TipoRetorno picks the source in Retorno.CarregarRetorno.
 * UpdatePanel is where warnings are shown. Each source reads its own configuration and filters:
 * the intermediary uses StatusBoletoIDs and FiltrosIntermediadorPagamentos, and the bank API uses
 * FiltrosAPI. The constructor creates these three collections, so callers can add to them without
 * null checks.
 */
using Jalritor.Boleto.Cobranca.UtilBoleto;
using System.Collections.Generic;
using System.Web.UI;

namespace Jalritor.Boleto.Cobranca.Retorno.Entidades
{
    public class MV_FiltrosParametros
    {
        public MV_FiltrosParametros()
        {
            this.StatusBoletoIDs = new List<int>();

            // Built as a dynamic-valued dictionary, which at runtime is the same type as the
            // declared Dictionary<string, object>.
            this.FiltrosAPI = new Dictionary<string, dynamic>();

            this.FiltrosIntermediadorPagamentos = new Dictionary<string, dynamic>();
        }

        public TipoRetorno TipoRetorno { get; set; }

        public UpdatePanel UpdatePanel { get; set; }

        public string DiretorioArquivo { get; set; }

        public int NumeroBanco { get; set; }

        public byte TipoNossoNumero { get; set; }

        public int TipoDataLancamentoTarifa { get; set; }

        public int EmpresaAtiva { get; set; }

        public string CodigosLiquidacao { get; set; }

        public Integracoes.IntermediadorPagamento.Entidades.Configuracao ConfiguracaoIntermediadorPagamentos { get; set; }

        public List<int> StatusBoletoIDs { get; set; }

        public Dictionary<string,object> FiltrosIntermediadorPagamentos { get; set; }

        public Integracoes.Bancos.Entidades.Configuracao ConfiguracaoAPI { get; set; }

        public Dictionary<string, object> FiltrosAPI { get; set; }
    }
}
