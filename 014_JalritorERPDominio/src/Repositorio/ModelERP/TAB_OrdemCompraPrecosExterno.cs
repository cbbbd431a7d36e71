/*
 * Holds a unit price, discounts, taxes, NCM and a note that a supplier submits through an external
 * access, for one purchase order item. Insert and update require both keys and a positive unit
 * price. NCM is checked when the configuration requires it or when one is given, and the note is
 * limited to 20 characters. The NCM rule reads the general configuration through _db, so the
 * context must be set first.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using System;
using Evvavex.Util;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_OrdemCompraPrecosExterno : EntidadeRN, IEntidade
    {
        #region Interface
        /// <summary>
        /// Sets _db before the inherited Validar() runs, because ValidarCampos reads _db.ConfGeral.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
        #endregion

        #region Sobrescritas
        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }
        #endregion

        #region Métodos 
        private void ValidarCampos()
        {
            // Both keys are non-nullable ints, so 0 means "not informed".
            if (CodOrdemCompraAcessoExterno == 0)
                _inconformidades.Add(new RegraInvalida("Acesso externo da cotação de compra não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdemCompraPrecosExterno>(x => x.CodOrdemCompraAcessoExterno)));

            if (CodOrdemCompraItens == 0)
                _inconformidades.Add(new RegraInvalida("Item da cotação de compra não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdemCompraPrecosExterno>(x => x.CodOrdemCompraItens)));

            // A zero or negative unit price is rejected; for example, 0.01 passes and 0 fails.
            if (ConversorHelper.Decimal(ValorUnitario) <= 0)
                _inconformidades.Add(new RegraInvalida("Valor unitário não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdemCompraPrecosExterno>(x => x.ValorUnitario)));

            // NCM is checked when the configuration flag reads as true, or when any NCM is
            // supplied. For example, with the flag off, an empty NCM is skipped, but "1234" still
            // fails the length check.
            if (ConversorHelper.Bool(_db.ConfGeral.ObrigarNCMCotacao) || !String.IsNullOrWhiteSpace(NCM))
            {
                // Reached only when the configuration requires NCM and none was given.
                if (String.IsNullOrWhiteSpace(NCM))
                    _inconformidades.Add(new RegraInvalida("NCM não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdemCompraPrecosExterno>(x => x.NCM)));

                else
                {
                    // Only the length is checked, not the content. For example, "12345678" passes
                    // and "1234.56.78" (10 characters) fails.
                    if (NCM.Length != 8)
                        _inconformidades.Add(new RegraInvalida($"NCM inválido. Deve conter 8 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdemCompraPrecosExterno>(x => x.NCM)));
                }

            }

            // A note of 21 characters is rejected. A whitespace-only note skips the check whatever
            // its length.
            if (!String.IsNullOrWhiteSpace(Observacao) && Observacao.Length > 20)
                _inconformidades.Add(new RegraInvalida("Observações não pode conter mais de 20 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdemCompraPrecosExterno>(x => x.Observacao)));

        }
        #endregion

        public int Cod { get; set; }
        public int CodOrdemCompraAcessoExterno { get; set; }
        public int CodOrdemCompraItens { get; set; }
        /// <summary>
        /// ValorUnitario is non-nullable, so an unset price reaches validation as 0 and is
        /// rejected.
        /// </summary>
        public decimal ValorUnitario { get; set; }
        public decimal? DescontoPercentual { get; set; }
        public decimal? DescontoUnitario { get; set; }
        public decimal? IPI { get; set; }
        public decimal? ST { get; set; }
        public decimal? ICMS { get; set; }
        public string NCM { get; set; }
        public string Observacao { get; set; }

        public virtual TAB_OrdemCompraAcessoExterno TAB_OrdemCompraAcessoExterno { get; set; }
        public virtual TAB_OrdemCompraItens TAB_OrdemCompraItens { get; set; }
    }
}
