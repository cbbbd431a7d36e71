// Members of agrotoxico_TAB_TiposAplicacaoAgrotoxicos that the application type rules
// (RegrasDeNegocio/Agrotoxicos/TiposAplicacao) and the prescription portal integration read and
// write; the map leaves the columns to EF's conventions.
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    public partial class agrotoxico_TAB_TiposAplicacaoAgrotoxicos : EntidadeRN
    {
        /// <summary>
        /// Required on include and update by ValidarCampos.
        /// </summary>
        public string Descricao { get; set; }
        /// <summary>
        /// Nullable: a type need not map to an application type of the prescription portal.
        /// </summary>
        public int? CodTipoAplicacaoIntegracaoReceituarioPortal { get; set; }

        /// <summary>
        /// Stores the operation and context in the fields the checks below read (_db in
        /// ValidarAoExcluir) before Validar() runs them.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        /// <summary>
        /// Include and update apply the same field checks.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
        }

        /// <summary>
        /// AsNoTracking reads saved rows only, so links added to the context but not saved yet do
        /// not block the delete; a link found adds a non-conformity rather than throwing.
        /// </summary>
        protected override void ValidarAoExcluir()
        {
            // The map keeps equipment and integration rows without cascade.
            if (_db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos.AsNoTracking().Any(x => x.CodTiposAplicacaoAgrotoxicos == Cod)
                || _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes.AsNoTracking().Any(x => x.CodTiposAplicacaoAgrotoxicos == Cod))
                _inconformidades.Add(new RegraInvalida("Não é possível excluir, pois existem equipamentos/integrações vinculados a este tipo de aplicação.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_TiposAplicacaoAgrotoxicos>(x => x.Cod)));
        }

        private void ValidarCampos()
        {
            // A blank or whitespace-only description, such as "  ", is rejected.
            if (string.IsNullOrWhiteSpace(Descricao)) _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_TiposAplicacaoAgrotoxicos>(x => x.Descricao)));
        }
    }
}
