/*
 * View model for one formulation as listed and edited. It carries the formulation's components and
 * an Editar flag that chooses between update and insert when saved.
 */
using System.Collections.Generic;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Componentes.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Entidades
{
    public class MV_Formulacoes
    {
        public MV_Formulacoes()
        {
            // The list starts empty, so code reading its Count needs no null check.
            FormulacoesComponentes = new List<MV_FormulacoesComponentes>();
        }

        public int Cod { get; set; }

        public int? CodProdutos { get; set; }

        public int? CodUsuarios { get; set; }

        public string Descricao { get; set; }

        public string Observacao { get; set; }

        public bool Padrao { get; set; }

        /// <summary>
        /// Recomputed from Observacao on every read.
        /// </summary>
        public string ObservacaoReduzida => TextoHelper.Substring(Observacao, 0, 50);

        public List<MV_FormulacoesComponentes> FormulacoesComponentes { get; set; }

        public bool Editar { get; set; }
    }
}
