// Members of TAB_ContratosGraosArquivos that the grain contract file rules
// (RegrasDeNegocio/Graos/ContratosGraos/ContratoGraosArquivos) read and write; the map leaves the
// columns to EF's conventions.
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ContratosGraosArquivos : EntidadeRN
    {
        public string Descricao { get; set; }
        /// <summary>Name of the stored file under the contract's folder.</summary>
        public string Arquivo { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            if (CodContratosGraos <= 0 && TAB_ContratosGraos == null) _inconformidades.Add(new RegraInvalida("Contrato não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ContratosGraosArquivos>(x => x.CodContratosGraos)));
            if (string.IsNullOrWhiteSpace(Descricao)) _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ContratosGraosArquivos>(x => x.Descricao)));
        }
    }
}
