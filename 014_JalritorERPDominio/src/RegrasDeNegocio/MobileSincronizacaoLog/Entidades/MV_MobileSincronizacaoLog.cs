/*
 * Plain data carrier for one mobile sync log entry, which GravarMobileSincronizacaoLog copies
 * field by field into a TAB_MobileSincronizacaoLog row.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MobileSincronizacaoLog.Entidades
{
    public class MV_MobileSincronizacaoLog
    {
        /// <summary>
        /// A value above zero makes GravarMobileSincronizacaoLog update that existing row; zero or
        /// less inserts a new one.
        /// </summary>
        public int Cod { get; set; }
        public int CodUsuarios { get; set; }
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
