// Member of TAB_Culturas that the prescription portal integration (RegrasDeNegocio/IntegracaoAgrotoxicosPortal)
// matches the portal's crops by; the map leaves the column to EF's conventions. Validar is what GravarCulturas
// (RegrasDeNegocio/Culturas) runs before saving a crop.
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Culturas : EntidadeRN
    {
        public int? CodCulturasIntegracaoReceituarioPortal { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            new Auditoria(_db).Gravar(auditoriaAcao,
                string.Format("{0} Cultura [{1}]", auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", Descricao),
                "Cultura", Cod.ToString());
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
        /// A crop needs a description.
        /// </summary>
        private void ValidarCampos()
        {
            if (string.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_Culturas>(x => x.Descricao)));
        }
    }
}
