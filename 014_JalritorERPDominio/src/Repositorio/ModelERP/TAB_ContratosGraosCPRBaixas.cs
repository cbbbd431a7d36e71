/*
 * Records a Quantidade written off against a TAB_ContratosGraosCPR row, optionally linked to a
 * TAB_AutorizacaoFaturamentoNew row and a TAB_Notas row. Creation and cancellation each keep their
 * own user and date fields, with Motivo and MotivoCancelamento as the two reason texts. Status and
 * Origem are stored as nullable bytes.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_ContratosGraosCPRBaixas
    {
        public int Cod { get; set; }
        public Nullable<int> CodContratosGraosCPR { get; set; }
        public Nullable<int> CodAutorizacaoFaturamentoNew { get; set; }
        public Nullable<int> CodNotas { get; set; }
        public Nullable<int> Quantidade { get; set; }
        public string Motivo { get; set; }
        public Nullable<System.DateTime> DataCriacao { get; set; }
        public Nullable<int> CodUsuariosCriacao { get; set; }
        public Nullable<byte> Status { get; set; }
        public Nullable<byte> Origem { get; set; }
        public string MotivoCancelamento { get; set; }
        public Nullable<int> CodUsuariosCancelamento { get; set; }
        public Nullable<System.DateTime> DataCancelamento { get; set; }
    
        public virtual TAB_ContratosGraosCPR TAB_ContratosGraosCPR { get; set; }
        public virtual TAB_AutorizacaoFaturamentoNew TAB_AutorizacaoFaturamentoNew { get; set; }
        public virtual TAB_Notas TAB_Notas { get; set; }
        /// <summary>
        /// Only the creating user has a navigation; CodUsuariosCancelamento is a bare key with no
        /// TAB_Usuarios property here.
        /// </summary>
        public virtual TAB_Usuarios TAB_Usuarios_UsuariosCriacao { get; set; }
    }
}
