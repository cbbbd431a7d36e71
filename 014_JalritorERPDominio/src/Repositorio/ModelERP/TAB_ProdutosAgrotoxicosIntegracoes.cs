/*
 * Validates the link between a product and an external integration code and audits each save.
 * Include and update first normalize blank or zero optional fields to null, then check the
 * required fields, then reject a second link of the same integration type for the same product.
 * Cancel and delete add no checks. The public Validar sets the inherited validation type and
 * context, runs the base Validar, and then writes an audit entry keyed by this record's Cod.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ProdutosAgrotoxicosIntegracoes : EntidadeRN, IEntidade
    {
        public TAB_ProdutosAgrotoxicosIntegracoes() { }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();

            // Runs after the base validation returns. The message starts with "Excluiu" when the
            // inherited audit action is Excluiu and with "Gravou" otherwise, followed by the
            // integration type's description and the integration code.
            new Auditoria(_db).Gravar(
               auditoriaAcao,
               string.Format("{0} Produto Integração Estados [{1} - {2}]",
                   auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                   this.TipoIntegracao.RetornaDescricaoDoEnumerado(true),
                   this.CodigoIntegracao
               ),
               "Produto Integração Estados",
               Cod.ToString(), "", false
               );
        }

        protected override void ValidarAoIncluir()
        {
            // The adjustment must run before the checks: a volume code of 0 becomes null here, so
            // the SIGEN rule below also reports it as missing.
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }

        private void AjustarCampos()
        {
            if (CodigoVolumeEmbalagem == 0)
                CodigoVolumeEmbalagem = null;

            if (string.IsNullOrWhiteSpace(DescricaoIntegracao))
                DescricaoIntegracao = null;

            if (string.IsNullOrWhiteSpace(DescricaoVolumeEmbalagem))
                DescricaoVolumeEmbalagem = null;
        }

        private void ValidarCampos()
        {
            // A product is accepted either by code or by an attached TAB_Produtos instance, which
            // covers a product given only through the navigation property.
            if (CodProdutos == 0 && TAB_Produtos == null)
                _inconformidades.Add(new RegraInvalida("Produto não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosAgrotoxicosIntegracoes>(x => x.CodProdutos)));

            if (TipoIntegracao == TipoIntegracao.NaoInformado)
                _inconformidades.Add(new RegraInvalida("Tipo de Integração não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosAgrotoxicosIntegracoes>(x => x.TipoIntegracao)));

            if (CodigoIntegracao == 0)
                _inconformidades.Add(new RegraInvalida("Código Integração não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosAgrotoxicosIntegracoes>(x => x.CodigoIntegracao)));

            if (TipoIntegracao == TipoIntegracao.SIGEN && CodigoVolumeEmbalagem == null)
                _inconformidades.Add(new RegraInvalida("Código do Volume não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosAgrotoxicosIntegracoes>(x => x.CodigoVolumeEmbalagem)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Another row with the same product and integration type counts as a duplicate. For
            // example, if product 10 already has a SIGEN link with Cod 3, a new SIGEN link for
            // product 10 finds that row, and the violation is added against CodigoIntegracao.
            System.Linq.IQueryable<TAB_ProdutosAgrotoxicosIntegracoes> integracoesDuplicadas = _db.TAB_ProdutosAgrotoxicosIntegracoes.Where(integracoes => integracoes.Cod != Cod &&
                                                                    integracoes.CodProdutos == CodProdutos && integracoes.TipoIntegracao == TipoIntegracao);
            if (integracoesDuplicadas.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(string.Format("Tipo de Integração já associado ao produto."),
                                                      ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosAgrotoxicosIntegracoes>(x => x.CodigoIntegracao)));
            }
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public TipoIntegracao TipoIntegracao { get; set; }
        public int CodigoIntegracao { get; set; }
        public string DescricaoIntegracao { get; set; }
        public int? CodigoVolumeEmbalagem { get; set; }
        public string DescricaoVolumeEmbalagem { get; set; }

        public virtual TAB_Produtos TAB_Produtos { get; set; }
    }
}
