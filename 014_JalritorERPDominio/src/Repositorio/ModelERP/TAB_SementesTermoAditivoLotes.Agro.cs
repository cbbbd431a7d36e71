// Members of TAB_SementesTermoAditivoLotes that the seed additive term rules
// (RegrasDeNegocio/Sementes/TermoAditivo) read and write; the map leaves the columns to EF's
// conventions.
using System;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_SementesTermoAditivoLotes : EntidadeRN
    {
        /// <summary>Cod of the lot (TAB_ProdutosLotesDetalhes).</summary>
        public int CodLote { get; set; }
        /// <summary>
        /// Not checked by ValidarCampos; only the new count is required.
        /// </summary>
        public int? NumeroEmbalagensOriginal { get; set; }
        public int? NumeroEmbalagensNovo { get; set; }
        public DateTime? DataTratamento { get; set; }

        /// <summary>
        /// Holds the kind passed to the three-argument Validar, because ValidarCampos takes no
        /// parameters and reads the kind from here.
        /// </summary>
        private TipoAditivo _tipoAditivo;

        /// <summary>
        /// tipoAditivo says what the term changes: the packing (Reembalagem), the treatment
        /// (Tratamento) or both; the lot must carry the data of that change.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, TipoAditivo tipoAditivo)
        {
            // All three fields are set before Validar() runs, so the checks below see this call's
            // kind, context and additive type.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            _tipoAditivo = tipoAditivo;

            Validar();
        }

        /// <summary>
        /// Inclusion and update share the same field checks.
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
        /// Checks accumulate rather than stopping at the first failure: with Ambos and nothing
        /// filled in, five inconformities are added, each naming its property through
        /// ReflectionHelper.
        /// </summary>
        private void ValidarCampos()
        {
            // A zero or negative lot key fails, so an unset int (0) is reported.
            if (CodLote <= 0) _inconformidades.Add(new RegraInvalida("Lote não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivoLotes>(x => x.CodLote)));

            // Ambos runs this branch and the treatment branch below; any other value of
            // _tipoAditivo skips both and leaves only the lot check.
            if (_tipoAditivo == TipoAditivo.Reembalagem || _tipoAditivo == TipoAditivo.Ambos)
            {
                // The ?? 0 makes null count as missing: null becomes 0 and fails, 0 fails,
                // negatives fail, and 5 passes.
                if ((NumeroEmbalagensNovo ?? 0) <= 0) _inconformidades.Add(new RegraInvalida("Número de embalagens novo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivoLotes>(x => x.NumeroEmbalagensNovo)));
                if ((PesoEmbalagemNovo ?? 0) <= 0) _inconformidades.Add(new RegraInvalida("Peso da embalagem nova não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivoLotes>(x => x.PesoEmbalagemNovo)));
            }

            // Runs for Tratamento or Ambos, independently of the packing branch above.
            if (_tipoAditivo == TipoAditivo.Tratamento || _tipoAditivo == TipoAditivo.Ambos)
            {
                // Only presence is checked here; any date is accepted.
                if (DataTratamento == null) _inconformidades.Add(new RegraInvalida("Data do tratamento não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivoLotes>(x => x.DataTratamento)));
                if ((CodSementesTratamentos ?? 0) <= 0) _inconformidades.Add(new RegraInvalida("Tratamento não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivoLotes>(x => x.CodSementesTratamentos)));
            }
        }
    }
}
