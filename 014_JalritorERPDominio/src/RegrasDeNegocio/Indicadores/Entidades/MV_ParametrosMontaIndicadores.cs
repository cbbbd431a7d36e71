using System;
using System.Collections.Generic;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades
{
    /// <summary>
    /// What a dashboard is built from: the dashboard, the user viewing it, the period and the
    /// custom filters on screen.
    /// </summary>
    public class MV_ParametrosMontaIndicadores
    {
        public int CodIndicadoresNewDashboards { get; set; }
        public int CodUsuarioAcessando { get; set; }
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
        public PeriodoAtualizacaoGrafico PeriodoAtualizacaoGrafico { get; set; }
        public List<TAB_FiltrosParametrosPersonalizados> FiltrosParametrosPersonalizados { get; set; }
        public ListView LstFiltrosParametrosPersonalizados { get; set; }
        public List<MV_CentrosCustoGridView> CentrosCustoGridItens { get; set; }
    }
}
