// Members of TAB_SementesTermosConformidade that the seed conformity term rules
// (RegrasDeNegocio/Sementes/TermosDeConformidade) read and write; the map leaves the columns to
// EF's conventions.
using System;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_SementesTermosConformidade : EntidadeRN
    {
        public int Numero { get; set; }
        public int? AnoTermo { get; set; }
        public int CodClientesLaboratorio { get; set; }
        public string SafraLote { get; set; }
        public string SafraInformativaTermo { get; set; }
        /// <summary>
        /// DataCriacao is not nullable, so it stays DateTime.MinValue unless a caller sets it, and
        /// ValidarCampos does not check it.
        /// </summary>
        public DateTime DataCriacao { get; set; }
        public byte[] Arquivo { get; set; }
        public bool? AssinadoDigitalmente { get; set; }

        /// <summary>
        /// Stores the validation kind and context in the inherited fields first and then runs the
        /// inherited Validar, so the checks below see this call's values and not those of an
        /// earlier call.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        /// <summary>
        /// Insert and update run the same checks.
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
        /// Each key of 0 or less adds one RegraInvalida with a message and the property name taken
        /// from the lambda. No check stops the others, so a term missing both company and
        /// laboratory gets two entries, and no exception is thrown here.
        /// </summary>
        private void ValidarCampos()
        {
            if (CodEmpresas <= 0) _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermosConformidade>(x => x.CodEmpresas)));
            if (CodProdutos <= 0) _inconformidades.Add(new RegraInvalida("Produto não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermosConformidade>(x => x.CodProdutos)));
            if (CodClientesTecnicoResponsavel <= 0) _inconformidades.Add(new RegraInvalida("Técnico responsável não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermosConformidade>(x => x.CodClientesTecnicoResponsavel)));
            if (CodClientesLaboratorio <= 0) _inconformidades.Add(new RegraInvalida("Laboratório não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermosConformidade>(x => x.CodClientesLaboratorio)));
        }
    }
}
