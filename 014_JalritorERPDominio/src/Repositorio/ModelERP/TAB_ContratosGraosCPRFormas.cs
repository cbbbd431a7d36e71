/*
 * Describes a grain contract form with a Descricao, two byte codes and three nullable flags, and
 * implements IEntidade. A null flag here is distinct from false.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using Jalritor.Util.UI;
    
    public partial class TAB_ContratosGraosCPRFormas : IEntidade
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public Nullable<bool> HabilitarAssinaturaEletronica { get; set; }
        public Nullable<byte> Tipo { get; set; }
        public Nullable<byte> VendaFixar { get; set; }
        public Nullable<bool> ReferenciarContratosCompraCPR { get; set; }
        public Nullable<bool> NaoValidarSaldos { get; set; }
    }
}
