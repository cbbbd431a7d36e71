// The domain's subreport definition: a Jalritor.Util.Report.SubreportDefinition (028) under the
// name the domain's reports use.
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Impressao
{
    [Serializable]
    public class SubreportDefinition : Jalritor.Util.Report.SubreportDefinition
    {
        public SubreportDefinition(string ReportName, byte[] Report) : base(ReportName, Report)
        {
        }
    }
}
