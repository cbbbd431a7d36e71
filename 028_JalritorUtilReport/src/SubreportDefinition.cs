/*
 * Pairs a subreport name with its definition bytes, which ReportViewer loads into each report it
 * builds.
 */
using System;

namespace Jalritor.Util.Report
{
    [Serializable]
    public class SubreportDefinition
    {
        public SubreportDefinition(string ReportName,byte[] Report)
        {
            this.ReportName = ReportName;
            this.Report = Report;
        }

        public string ReportName { get; set; }
        public byte[] Report { get; set; }
    }
}
