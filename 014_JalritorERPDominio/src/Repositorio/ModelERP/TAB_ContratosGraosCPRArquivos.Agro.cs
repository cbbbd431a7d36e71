// Members of TAB_ContratosGraosCPRArquivos that the CPR contract file rules
// (RegrasDeNegocio/Graos/ContratosGraosCPR/ContratoGraosCPRArquivos) read and write; the map leaves the
// columns to EF's conventions.
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ContratosGraosCPRArquivos : EntidadeRN
    {
        public string Descricao { get; set; }
        /// <summary>Name of the stored file under the CPR's folder.</summary>
        public string Arquivo { get; set; }

        private bool _validarContrato;

        /// <summary>
        /// validarContrato: the file must belong to a CPR contract.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, bool validarContrato = true)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            _validarContrato = validarContrato;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            if (_validarContrato && CodContratosGraosCPR <= 0 && TAB_ContratosGraosCPR == null) _inconformidades.Add(new RegraInvalida("Contrato CPR não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ContratosGraosCPRArquivos>(x => x.CodContratosGraosCPR)));
            if (string.IsNullOrWhiteSpace(Descricao)) _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ContratosGraosCPRArquivos>(x => x.Descricao)));
        }
    }
}
