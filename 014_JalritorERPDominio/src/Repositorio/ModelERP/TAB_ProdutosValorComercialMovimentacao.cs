/*
 * Validates a commercial value movement: a product's commercial and average values for a company,
 * with before and after amounts, a date, a user and an optional note reference. Include and update
 * first turn zero note codes into null, then check the codes, amounts and date. Cancel and delete
 * add no checks. The public Validar stores the validation type and context in inherited fields
 * before delegating to the base Validar.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ProdutosValorComercialMovimentacao : EntidadeRN, IEntidade
    {
        public TAB_ProdutosValorComercialMovimentacao() { }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }

        private void AjustaCampos()
        {
            // A note code or number of 0 means the movement has no note, so both are stored as
            // null instead of as references to note 0.
            if (CodNotas == 0) CodNotas = null;
            if (NumeroNota == 0) NumeroNota = null;
        }

        private void ValidarCampos()
        {
            // Every check runs and adds its own violation, so one call can report several
            // problems. Codes must be positive, and all four amounts must be zero or more.
            if (CodEmpresas <= 0) _inconformidades.Add(new RegraInvalida("Empresa não foi informada para gravar o valor comercial.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosValorComercialMovimentacao>(x => x.CodEmpresas)));
            if (CodProdutos <= 0) _inconformidades.Add(new RegraInvalida("Produto não foi informado para gravar o valor comercial.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosValorComercialMovimentacao>(x => x.CodProdutos)));
            if (ValorComercialAnterior < 0) _inconformidades.Add(new RegraInvalida("Valor comercial anterior não pode ser negativo.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosValorComercialMovimentacao>(x => x.ValorComercial)));
            if (ValorMedioComercialAnterior < 0) _inconformidades.Add(new RegraInvalida("Valor médio comercial anterior não pode ser negativo.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosValorComercialMovimentacao>(x => x.ValorMedioComercial)));
            if (ValorComercial < 0) _inconformidades.Add(new RegraInvalida("Valor comercial não pode ser negativo.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosValorComercialMovimentacao>(x => x.ValorComercial)));
            if (ValorMedioComercial < 0) _inconformidades.Add(new RegraInvalida("Valor médio comercial não pode ser negativo.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosValorComercialMovimentacao>(x => x.ValorMedioComercial)));
            // An unset DateTime defaults to DateTime.MinValue, so this catches a movement whose
            // date was never assigned.
            if (Data == System.DateTime.MinValue) _inconformidades.Add(new RegraInvalida("Data informada para gravar o valor comercial é inválida.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosValorComercialMovimentacao>(x => x.Data)));
        }

        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public decimal QuantidadeNota { get; set; }
        public decimal ValorComercialAnterior { get; set; }
        public decimal ValorMedioComercialAnterior { get; set; }
        public decimal ValorComercial { get; set; }
        public decimal ValorMedioComercial { get; set; }
        /// <summary>
        /// Not nullable, unlike the date in TAB_Cotacoes, which is why an unset value shows up as
        /// MinValue rather than null.
        /// </summary>
        public System.DateTime Data { get; set; }
        public int CodUsuarios { get; set; }
        public int? CodNotas { get; set; }
        public long? NumeroNota { get; set; }
        public string MotivoAcerto { get; set; }

        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Notas TAB_Notas { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
    }
}
