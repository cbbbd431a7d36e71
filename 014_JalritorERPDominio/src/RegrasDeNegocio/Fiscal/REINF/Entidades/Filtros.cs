/*
 * Carries filter and sort values for REINF data: the event, company codes, a contributor company,
 * optional start and end dates, period strings, lists of note, client and cash-bank codes,
 * rectification data, a keep-rejection flag, an opening/closing indicator, and a sort column with
 * an optional direction. It holds no logic, so the code that reads it decides which fields are
 * required and how empty lists or null dates are treated.
 */
using Jalritor.EFDReinf.UtilReinf;
using System;
using System.Collections.Generic;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades
{
    public class Filtros
    {
        public string Evento { get; set; }
        public List<int> CodEmpresas { get; set; }
        public int EmpresaContribuinte { get; set; }
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
        public string PeriodoAnoMesFechamentoAbertura { get; set; }        
        public List<int> CodigosNotas { get; set; }
        public List<int> CodigosClientes { get; set; }
        public List<int> CodigosBancosCaixa { get; set; }
        public string MesAnoFechamentoAbertura { get; set; }
        public IndicadorRetificacao IndicadorRetificacao { get; set; }
        public string ReciboRetificacao { get; set; }
        public TipoInformacaoContribuinte InformacaoContribuinte { get; set; }
        public bool ManterRegistroRejeicao { get; set; }
        public int IndicadorAberturaFechamento { get; set; }
        public string Ordem { get; set; }
        public SortDirection? DirecaoOrdem { get; set; }
        public TipoPessoa TipoPessoa { get; set; }
    }
}
