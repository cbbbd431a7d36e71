/*
 * Business entity for a pesticide receipt: keys to crop, product and application type, a dose
 * conversion factor, free-text guidance fields, and the database diagnostic rows linked to it.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Receita.Entidades
{
    /// <summary>
    /// Entidade de negócio - CamadaNegocio.Produto.Agrotoxico.Receita.Receita
    /// </summary>
    public class Receita
    {
        #region Atributos publicos

        public int Cod { get; set; }

        public bool Ativo { get; set; }
        public int CodCulturas { get; set; }
        public int CodProdutos { get; set; }
        public int CodTiposAplicacaoAgrotoxicos { get; set; }
        public decimal ConversorDose { get; set; }

        public string Concentracao { get; set; }

        public string Epoca { get; set; }
        public string Fitoxidade { get; set; }
        public string Formulacao { get; set; }
        public string IntervaloSeguranca { get; set; }
        public string ModalidadeAplicacao { get; set; }
        public string Observacoes { get; set; }
        public string Orientacao { get; set; }
        public string Toxidade { get; set; }

        /// <summary>
        /// Holds repository entities directly, not ReceitaDiagnosticos business objects.
        /// </summary>
        public List<agrotoxico_TAB_ReceitaDiagnosticos> Diagnosticos { get; set; }
        #endregion
    }
}
