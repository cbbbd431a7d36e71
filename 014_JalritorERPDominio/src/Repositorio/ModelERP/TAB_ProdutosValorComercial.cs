/*
 * Validates a product's commercial value per company and records what the values were before the
 * current edit. Include and update first copy the tracked original values into the Anterior
 * fields, then reject missing company or product codes and negative values. Cancel and delete add
 * no checks. The public Validar sets the inherited type and context, runs the base Validar, and
 * writes an audit entry unless the caller passes gravarAuditoria as false.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ProdutosValorComercial : EntidadeRN, IEntidade
    {
        /// <summary>
        /// All four amounts start at 0, which is what the Anterior fields keep for an instance the
        /// context does not track.
        /// </summary>
        public TAB_ProdutosValorComercial()
        {
            ValorComercialAnterior = 0;
            ValorMedioComercialAnterior = 0;
            ValorComercial = 0;
            ValorMedioComercial = 0;
        }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, bool gravarAuditoria = true)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();

            if (gravarAuditoria)
            {
                // The audit key is CodProdutos, and the message lists the product, company,
                // commercial value and average commercial value.
                new Auditoria(_db).Gravar(
                  auditoriaAcao,
                  string.Format("{0} valor comercial do produto. [Prod {1} - Emp {2} - Vlr {3} - VlrM - {4}]",
                      auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                      this.CodProdutos,
                      this.CodEmpresas,
                      this.ValorComercial,
                      this.ValorMedioComercial
                  ),
                  "Produto Valor Comercial",
                  CodProdutos.ToString(), "", false
                  );
            }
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
            // When the context tracks this instance, ValorComercialAnterior and
            // ValorMedioComercialAnterior take the values as originally loaded, not the edited
            // ones. For example, a record loaded with ValorComercial 10.00 and changed to 12.50
            // ends with ValorComercialAnterior 10.00 and ValorComercial 12.50.
            var entidade = _db.Entry<TAB_ProdutosValorComercial>(this);

            if (entidade.State != EntityState.Detached)
            {
                ValorComercialAnterior = (decimal)entidade.OriginalValues[ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosValorComercial>(x => x.ValorComercial)];
                ValorMedioComercialAnterior = (decimal)entidade.OriginalValues[ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosValorComercial>(x => x.ValorMedioComercial)];
            }
        }

        private void ValidarCampos()
        {
            // Codes of 0 or below count as missing. Each check adds its own violation, so several
            // can be reported at once.
            if (CodEmpresas <= 0) _inconformidades.Add(new RegraInvalida("Empresa não foi informada para gravar o valor comercial.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosValorComercial>(x => x.CodEmpresas)));
            if (CodProdutos <= 0) _inconformidades.Add(new RegraInvalida("Produto não foi informado para gravar o valor comercial.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosValorComercial>(x => x.CodProdutos)));
            if (ValorComercial < 0) _inconformidades.Add(new RegraInvalida("Valor comercial não pode ser negativo.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosValorComercial>(x => x.ValorComercial)));
            if (ValorMedioComercial < 0) _inconformidades.Add(new RegraInvalida("Valor comercial não pode ser negativo.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosValorComercial>(x => x.ValorMedioComercial)));
        }

        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public decimal ValorComercialAnterior { get; set; }
        public decimal ValorMedioComercialAnterior { get; set; }
        public decimal ValorComercial { get; set; }
        public decimal ValorMedioComercial { get; set; }

        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }
    }
}
