using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// One step of a synchronisation of the mobile app, as the app logs it: which entity, the
    /// times of its download (Api) and of its saving on the device (Gravar), and how many records.
    /// </summary>
    public class SincronizacaoLog
    {
        public int Cod { get; set; }
        public int CodUsuario { get; set; }
        public string Entidade { get; set; }
        public DateTime? DataInicioApi { get; set; }
        public DateTime? DataFimApi { get; set; }
        public DateTime? DataInicioGravar { get; set; }
        public DateTime? DataFimGravar { get; set; }
        public decimal TempoTotal { get; set; }
        public int? QuantidadeRegistros { get; set; }
        public string SincronizacaoID { get; set; }
        public MobileSincronizacaoLogOperacao Operacao { get; set; }
    }
}
