// Members of TAB_ClientesVisitasImagens that GravarImagensClientesVisitas (RegrasDeNegocio/Visitas)
// writes; the map leaves them to EF's conventions (a column of the same name). Validar is what it
// runs before saving a visit's image.
using System;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ClientesVisitasImagens : EntidadeRN
    {
        public string Legenda { get; set; }
        public string NomeArquivo { get; set; }
        public DateTime? DataRegistro { get; set; }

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
        /// An image belongs to a visit, given by its key or by the visit entity saved with it.
        /// </summary>
        private void ValidarCampos()
        {
            if (CodClientesVisitas <= 0 && TAB_ClientesVisitas == null)
                _inconformidades.Add(new RegraInvalida("Visita não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesVisitasImagens>(x => x.CodClientesVisitas)));
        }
    }
}
