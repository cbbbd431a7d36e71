// The domain's report data source: a Jalritor.Util.Report.ReportDataSource (028) under the
// name the domain's reports use.
using System;
using System.Collections.Generic;
using System.Data;

namespace Jalritor.ERP.Dominio.Relatorios.Impressao
{
    [Serializable]
    public class ReportDataSource : Jalritor.Util.Report.ReportDataSource
    {
        public ReportDataSource(string name, IEnumerable<object> dataSourceValue) : base(name, dataSourceValue)
        {
        }

        public ReportDataSource(string name, DataTable dataTableValue) : base(name, dataTableValue)
        {
        }
    }
}
