/*
 * Business entity passed to GravarReceitaDiagnosticos.Gravar to insert or update one diagnostic
 * row of a receipt.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Receita.Entidades
{
    /// <summary>
    /// Entidade de negócio - CamadaNegocio.Produto.Agrotoxico.ReceitaDiagnosticos.ReceitaDiagnosticos
    /// </summary>
    public class ReceitaDiagnosticos
    {
        #region Atributos publicos

        public int Cod { get; set; }

        /// <summary>
        /// Internal, so only this assembly can set it; when present on insertion, Gravar links the
        /// row through this navigation property instead of CodReceita.
        /// </summary>
        internal agrotoxico_TAB_Receita agrotoxico_TAB_Receita { get; set; }

        public int CodReceita { get; set; }
        public int? CodUsuarios { get; set; }

        public decimal Dosagem { get; set; }
        public int CodDiagnosticos { get; set; }
        public int? CodUnidadesMedidasAreaTratar { get; set; }
        public int? CodUnidadesMedidasDosagem { get; set; }
        public int? QuantidadeMaximaAplicacoes { get; set; }

        #endregion
    }
}
