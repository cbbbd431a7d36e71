/*
 * Row shape for the process tracking report: each instance is one item of the list bound as the
 * "MV_AcompanhamentoProcessos" data source. Most dates are carried as text, while DataETA is a
 * nullable DateTime and DataPresencaCarga is typed as object.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Comex.AcompanhamentoProcessos.ModelView
{
    public class MV_AcompanhamentoProcessos
    {
        public int CodComexProcessos { get; set; }
        public int CodComexProcessosStatus { get; set; }
        public String CodigoInterno { get; set; }
        public String NumeroOrigem { get; set; }
        public String StatusDescricao { get; set; }
        public String DataRegistro1 { get; set; }
        public String CodigoBL { get; set; }
        public String DataRegistroDI { get; set; }
        public String DataDesembaraco { get; set; }
        public String DataRegistro2 { get; set; }
        public DateTime? DataETA { get; set; }
        public String Importador { get; set; }
        public String Exportador { get; set; }
        public int? CodFreeTime { get; set; }
        public int? CodDIstatus { get; set; }
        public int? CodNavio { get; set; }
        public Decimal? PesoLiquido { get; set; }
        public Decimal? PesoBruto { get; set; }
        public String PortoEmbarqueDsc { get; set; }
        public String AgenteBL { get; set; }
        /// <summary>
        /// Typed as object, so the report receives whatever value the loader puts here.
        /// </summary>
        public Object DataPresencaCarga { get; set; }
        public String COCodigo { get; set; }
        public String BookingCod { get; set; }
        public String AgenciaCarga { get; set; }
    }
}
