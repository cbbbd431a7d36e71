// Members of TAB_ClientesVisitas that the mobile API's visits read; the map leaves them to EF's
// conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ClientesVisitas
    {
        public int CodFuncionarios { get; set; }
        /// <summary>
        /// The visited person's name where the visit names no customer yet.
        /// </summary>
        public string DescricaoCliente { get; set; }
        public int? CodCidades { get; set; }
        public StatusVisita Status { get; set; }
        /// <summary>
        /// "N" normal, "C" cancelled (with its MotivoCancelamento).
        /// </summary>
        public string Situacao { get; set; }
        public string MotivoCancelamento { get; set; }
        public DateTime DataAgendamento { get; set; }
        public DateTime DataCriacao { get; set; }
        public DateTime? DataVisita { get; set; }
        public DateTime? DataCheckIn { get; set; }
        public DateTime? DataCheckOut { get; set; }
        public DateTime? DataUltimaAlteracao { get; set; }
        public string Endereco { get; set; }
        public string Telefone { get; set; }
        public string Objetivo { get; set; }
        public string Observacoes { get; set; }
        public int? KmInicial { get; set; }
        public int? KmFinal { get; set; }
    }
}
