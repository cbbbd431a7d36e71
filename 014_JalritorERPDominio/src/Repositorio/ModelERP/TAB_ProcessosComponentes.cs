/*
 * Describes one process step for a product component: machine, process, sequence, operation,
 * preparation and setup times, tool and notes. Validar stores the validation kind and context and
 * runs the inherited validation. Insert and update call AjustaCampos then ValidarCampos, both
 * empty, and cancel and delete do nothing. As a result every field, including Seq and the times,
 * may be null or hold any value.
 */
using Jalritor.Util.UI;
using System.Security.Policy;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using EnumHelper = Evvavex.Util.EnumHelper;
using ReflectionHelper = Evvavex.Util.ReflectionHelper;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ProcessosComponentes : EntidadeRN, IEntidade
    {
        #region Propriedades

        /// <summary>
        /// Identity column: the database assigns Cod on insert.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int? CodMaquinas { get; set; }
        public int? CodProcessos { get; set; }
        public int? CodProdutosComponentes { get; set; }
        public int? Seq { get; set; }
        /// <summary>
        /// The times are nullable long values; this class enforces no unit or range on them.
        /// </summary>
        public long? TempoOperacao { get; set; }
        public long? TempoPreparo { get; set; }
        public long? TempoSetup { get; set; }
        public string Ferramenta { get; set; }
        public string Observacoes { get; set; }
        public virtual TAB_ProdutosFormulacoesComponentes TAB_ProdutosFormulacoesComponentes { get; set; }

        #endregion

        #region IEntidade Members

        public void Validar(Jalritor.Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        #endregion

        #region Métodos de Validação

        protected override void ValidarAoIncluir()
        {
            AjustaCampos();
            ValidarCampos();
        }
        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
        }
        protected override void ValidarAoCancelar()
        {}
        protected override void ValidarAoExcluir()
        {}

        private void AjustaCampos()
        {}
        private void ValidarCampos()
        {}

        #endregion
    }
}
