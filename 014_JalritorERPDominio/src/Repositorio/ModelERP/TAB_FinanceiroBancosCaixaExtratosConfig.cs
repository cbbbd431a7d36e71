/*
 * Validates a bank statement configuration entry: its bank, the document or statement history to
 * match, optional date and value ranges, and the account plan code. Validar stores the mode and
 * context before the inherited Validar runs. Include and update both run AjustarCampos, then
 * ValidarCampos, then the duplicate hook. ValidarCampos appends every failure to _inconformidades
 * rather than stopping at the first, so one pass reports every broken rule.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using Jalritor.Util.UI.Mensagens;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.Util;

    public partial class TAB_FinanceiroBancosCaixaExtratosConfig : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            this.Validar();
        }

        protected override void ValidarAoIncluir()
        {
            this.AjustarCampos();
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            this.AjustarCampos();
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
            
        }

        private void AjustarCampos()
        {

        }

        private void ValidarCampos()
        {

            // CodBancos is a non-nullable int, so 0 is what an unset value looks like and is
            // treated as not informed.
            if (CodBancos == 0)
                _inconformidades.Add(new RegraInvalida("Banco não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.CodBancos), 2));

            // At least one of Documento and HistoricoExtrato must be non-blank, and text made only
            // of whitespace counts as blank.
            if (string.IsNullOrWhiteSpace(Documento) && string.IsNullOrWhiteSpace(HistoricoExtrato))
            {
                _inconformidades.Add(new RegraInvalida("É necessário informar pelo menos um dos campos [Documento ou Histórico].", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.Documento), 2));
                // A second entry with an empty message records HistoricoExtrato too, so both
                // fields carry an inconformity while the explanatory text is added only once.
                _inconformidades.Add(new RegraInvalida("", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.HistoricoExtrato), 2));
            }
            else
            {
                // Length limits are checked only when at least one of the two fields is filled,
                // and a null field skips its own check; Documento alone with 15 characters passes.
                if (Documento != null && Documento.Length > 20)
                    _inconformidades.Add(new RegraInvalida("Documento deve ter no máximo 20 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.Documento), 2));
                if (HistoricoExtrato != null && HistoricoExtrato.Length > 70)
                    _inconformidades.Add(new RegraInvalida("Histórico deve ter no máximo 70 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.HistoricoExtrato), 2));
            }

            // The date range is all-or-nothing: one bound without the other names the missing
            // bound, both blank disables the range, and only when both are set are they compared.
            if (!string.IsNullOrWhiteSpace(DataInicial) && string.IsNullOrWhiteSpace(DataFinal))
                _inconformidades.Add(new RegraInvalida("Data Final não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.DataFinal), 2));
            else if (string.IsNullOrWhiteSpace(DataInicial) && !string.IsNullOrWhiteSpace(DataFinal))
                _inconformidades.Add(new RegraInvalida("Data Inicial não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.DataInicial), 2));
            else if (!string.IsNullOrWhiteSpace(DataInicial) && !string.IsNullOrWhiteSpace(DataFinal))
            {
                // Both strings go through the Date() extension and only the day part is compared,
                // so equal days pass and a start day later than the end day is rejected.
                if (DataInicial.Date().Date > DataFinal.Date().Date)
                    _inconformidades.Add(new RegraInvalida("Data Inicial deve ser menor que a Data Final.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.DataInicial), 2));
            }

            // Negative bounds are flagged here, independently of the pairing rules below.
            if (ValorInicial < 0)
                _inconformidades.Add(new RegraInvalida("Valor Inicial deve ser maior ou igual a zero.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.ValorInicial), 2));
            if (ValorFinal < 0)
                _inconformidades.Add(new RegraInvalida("Valor Final deve ser maior ou igual a zero.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.ValorFinal), 2));

            // Zero means the value bound is absent: 0 and 0 disables the range, 100 with 0 asks
            // for the final value, 0 with 100 asks for the initial value, and 150 with 100 fails
            // the order check. 100 with 100 passes because the comparison is strict.
            if (ValorInicial > 0 && ValorFinal == 0)
                _inconformidades.Add(new RegraInvalida("Valor Final não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.ValorFinal), 2));
            else if (ValorInicial == 0 && ValorFinal > 0)
                _inconformidades.Add(new RegraInvalida("Valor Inicial não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.ValorInicial), 2));
            else if (ValorInicial > ValorFinal)
            {
                _inconformidades.Add(new RegraInvalida("Valor Inicial deve ser menor que o Valor Final.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.ValorInicial), 2));
            }

            // The account plan code is required, with 0 meaning not informed.
            if (CodPlanoContas == 0)
                _inconformidades.Add(new RegraInvalida("Plano de Contas não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.CodPlanoContas), 2));

            // Historico is optional and null passes. When it is set it is limited to 50
            // characters, fewer than the 70 allowed for HistoricoExtrato.
            if (Historico != null && Historico.Length > 50)
                _inconformidades.Add(new RegraInvalida("Histórico deve ter no máximo 50 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.Historico), 2));
          
        }

        private void ValidarRegistroDuplicado()
        {

        }

        #region Atributos

        /// <summary>
        /// Identity key assigned by the database on insert.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public int CodBancos { get; set; }

        public string HistoricoExtrato { get; set; }

        public int CodPlanoContas { get; set; }

        public int CodCentrosCusto { get; set; }

        public int CodSubCentrosCusto { get; set; }

        public string Historico { get; set; }

        public string Documento { get; set; }

        public string DataInicial { get; set; }

        public string DataFinal { get; set; }

        public decimal ValorInicial { get; set; }

        public decimal ValorFinal { get; set; }

        public int CodHistoricos { get; set; }

        public byte? TipoDocumentoLivroCaixaDigitalProdutorRural { get; set; }

        public TipoDataLancamentoExtrato? DataLancamentoExtrato { get; set; }

        public TipoLancamento TipoLancamento { get; set; }

        public int? CodBancoTransferencia { get; set; }

        public int? CodCentrosCustoDestino { get; set; }

        public int? CodSubCentrosCustoDestino { get; set; }

        #endregion
    }
}
