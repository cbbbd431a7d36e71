// Members of agro_TAB_OcorrenciasImagens that GravarOcorrenciasImagens (RegrasDeNegocio/Agro) writes;
// the map leaves them to EF's conventions (a column of the same name).
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    public partial class agro_TAB_OcorrenciasImagens : EntidadeRN
    {
        public int CodOcorrencias { get; set; }
        public string NomeArquivo { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        /// <summary>
        /// An image belongs to an occurrence and names the file saved for it.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            if (CodOcorrencias <= 0)
                _inconformidades.Add(new RegraInvalida("Ocorrência não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<agro_TAB_OcorrenciasImagens>(x => x.CodOcorrencias)));

            if (string.IsNullOrWhiteSpace(NomeArquivo))
                _inconformidades.Add(new RegraInvalida("Arquivo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<agro_TAB_OcorrenciasImagens>(x => x.NomeArquivo)));
        }
    }
}
