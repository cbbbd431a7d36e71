// Validation GravarAtividadesTalhoes and ExcluirAtividadesTalhoes (RegrasDeNegocio/Agro) run
// before saving or removing an activity's field plot.
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    public partial class agro_TAB_AtividadesTalhoes : EntidadeRN
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
        }

        /// <summary>
        /// CodTalhoes is a required key of the table: a plot must be chosen.
        /// </summary>
        private void ValidarCampos()
        {
            if (CodTalhoes <= 0)
                _inconformidades.Add(new RegraInvalida("Talhão não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<agro_TAB_AtividadesTalhoes>(x => x.CodTalhoes)));
        }
    }
}
