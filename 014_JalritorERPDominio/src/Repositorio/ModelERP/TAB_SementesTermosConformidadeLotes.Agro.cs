// Members of TAB_SementesTermosConformidadeLotes that the seed conformity term rules
// (RegrasDeNegocio/Sementes) read and write; the map leaves the column to EF's conventions.
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_SementesTermosConformidadeLotes : EntidadeRN
    {
        /// <summary>Lot description, as the seed additive terms look it up.</summary>
        public string Lote { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            if (string.IsNullOrWhiteSpace(Lote)) _inconformidades.Add(new RegraInvalida("Lote não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermosConformidadeLotes>(x => x.Lote)));
        }
    }
}
