using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Core.Objects.DataClasses;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FinanceiroOcorrencias
    {
        // Qualquer regra de validação deve ser codificada em TAB_FinanceiroOcorrencias.cs e não aqui.

        // Propriedades principais
        public int Cod { get; set; }

        // Propriedades 
        public int? CodBancos { get; set; }
        /// <summary>
        /// Nullable so that AjustarCampos can store a zero key or DateTime.MinValue as null.
        /// </summary>
        public int? CodFinanceiroTitulos { get; set; }
        public string CodigoBarras { get; set; }
        public string NossoNumero { get; set; }
        public string Ocorrencia { get; set; }
        public System.DateTime? Data { get; set; }

        // Propriedades relacionadas (chave estrangeira)
        public virtual TAB_Bancos TAB_Bancos { get; set; }
        public virtual TAB_FinanceiroTitulos TAB_FinanceiroTitulos { get; set; }
    }
}
