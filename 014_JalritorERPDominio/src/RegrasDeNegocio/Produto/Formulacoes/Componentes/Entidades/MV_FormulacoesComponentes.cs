/*
 * Carries one component line of a formulation to the save routine, together with its nested
 * process entries and an Editar flag that chooses update or insert.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Processos.Componentes.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Componentes.Entidades {
    public class MV_FormulacoesComponentes {
        public MV_FormulacoesComponentes() {
            // The list starts empty so the save routine can read Count directly.
            ProcessosComponentes = new List<MV_ProcessosComponentes>();
        }

        public int Cod { get; set; }
        public int CodProdutosFormulacoes { get; set; }
        public int CodComponentes { get; set; }
        public int Ordem { get; set; }
        public decimal Quantidade { get; set; }
        public decimal PercentualPerda { get; set; }
        public bool CalcularQuantidadePorUnidade { get; set; }
        public bool ArredondarQuantidade { get; set; }
        public string Referencia { get; set; }
        public string Descricao { get; set; }
        public decimal Custo { get; set; }
        public decimal ValorUnitario { get; set; }
        /// <summary>
        /// Computed on each read and never stored, for example Quantidade 2.5 times ValorUnitario 4
        /// gives 10. Custo and PercentualPerda do not enter it.
        /// </summary>
        public decimal ValorTotal => Quantidade * ValorUnitario;
        public List<MV_ProcessosComponentes> ProcessosComponentes { get; set; }
        public bool Editar { get; set; }
    }
}
