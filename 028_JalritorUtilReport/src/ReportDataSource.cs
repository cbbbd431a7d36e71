using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;

namespace Jalritor.Util.Report
{
    /// <summary>
    /// Representa pares nome/valor que podem ser usados como origens de dados que dão suporte a um relatório
    /// </summary>
    [Serializable()]
    public class ReportDataSource
    {

        public ReportDataSource(String name, IEnumerable<object> dataSourceValue)
        {
            this.name = name;
            this.dataSourceValue = dataSourceValue;
        }


        public ReportDataSource(String name, DataTable dataTableValue)
        {
            this.name = name;
            this.dataTableValue = dataTableValue;
        }

        /// <summary>
        /// Obtém ou define o nome da origem de dados do relatório
        /// </summary>
        public string name { get; set; }

        /// <summary>
        /// Obtém ou define os dados da origem de dados do relatório
        /// </summary>
        public IEnumerable<object> dataSourceValue { get; set; }

        /// <summary>
        /// Obtém ou define os dados da origem de dados do relatório
        /// </summary>
        public DataTable dataTableValue { get; set; }
    }
}
