// Members of TAB_ComexProcessosFinanceiroDespesas that GravarFinanceiroDespesas
// (RegrasDeNegocio/Comex) writes; the map leaves them to EF's conventions. Validar is what it runs
// before saving an import process expense.
using System;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ComexProcessosFinanceiroDespesas : EntidadeRN
    {
        public DateTime Data { get; set; }
        public DateTime DataInclusao { get; set; }
        public string DescricaoArquivoImportado { get; set; }
        public string Observacoes { get; set; }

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
        /// The process, the expense and the user are required keys of the table.
        /// </summary>
        private void ValidarCampos()
        {
            if (CodComexProcessos <= 0)
                _inconformidades.Add(new RegraInvalida("Processo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ComexProcessosFinanceiroDespesas>(x => x.CodComexProcessos)));

            if (CodComexDespesas <= 0)
                _inconformidades.Add(new RegraInvalida("Despesa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ComexProcessosFinanceiroDespesas>(x => x.CodComexDespesas)));

            if (CodUsuarios <= 0)
                _inconformidades.Add(new RegraInvalida("Usuário não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ComexProcessosFinanceiroDespesas>(x => x.CodUsuarios)));
        }
    }
}
