using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Core.Objects.DataClasses;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FinanceiroBancosCaixaExtratosConciliacao
    {
        // Qualquer regra de validação deve ser codificada em TAB_FinanceiroBancosCaixaExtratosConciliacao.cs e não aqui.

        // Propriedades principais
        public int Cod { get; set; }

        // Propriedades 
        public int CodFinanceiroBancosCaixa { get; set; }
        /// <summary>
        /// A plain int, so an unset value is zero, which ValidarCampos rejects.
        /// </summary>
        public int CodFinanceiroBancosCaixaExtratos { get; set; }
        public bool LancamentoAutomatico { get; set; }

        // Propriedades relacionadas (chave estrangeira)
        public virtual TAB_FinanceiroBancosCaixa TAB_FinanceiroBancosCaixa { get; set; }
        public virtual TAB_FinanceiroBancosCaixaExtratos TAB_FinanceiroBancosCaixaExtratos { get; set; }
    }
}
