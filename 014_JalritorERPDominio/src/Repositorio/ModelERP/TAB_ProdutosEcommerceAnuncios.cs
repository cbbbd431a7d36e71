/*
 * Holds an e-commerce listing for a product: price, description, listing type, status and a set of
 * variants. Validar stores the validation kind and context and runs the inherited Validar. Insert
 * and update normalise the integration code and require price, description and listing type. The
 * duplicate, cancel and delete hooks add no checks.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ProdutosEcommerceAnuncios : EntidadeRN, IEntidade
    {
        public TAB_ProdutosEcommerceAnuncios()
        {
            // The variant collection starts empty, so it can be filled without a null check.
            this.TAB_ProdutosEcommerceAnunciosVariantes = new HashSet<TAB_ProdutosEcommerceAnunciosVariantes>();
        }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        protected override void ValidarAoIncluir()
        {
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

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustarCampos()
        {
            // Only an exactly empty string becomes null; whitespace-only values are kept as they
            // are.
            if (CodProdutoIntegracao == "")
                CodProdutoIntegracao = null;
        }

        private void ValidarCampos()
        {
            // Zero counts as missing, so the price must be strictly positive.
            if (Preco <= 0)
                _inconformidades.Add(new RegraInvalida("É necessário insrerir um preço.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosEcommerceAnuncios>(x => x.Preco)));

            if (string.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida("É necessário inserir uma descrição.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosEcommerceAnuncios>(x => x.Descricao)));

            // The listing type is required, while StatusAnuncioIntegracao is not checked.
            if (string.IsNullOrWhiteSpace(TipoAnuncioIntegracao))
                _inconformidades.Add(new RegraInvalida("É necessário escolher um tipo de anúncio.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosEcommerceAnuncios>(x => x.TipoAnuncioIntegracao)));
        }

        private void ValidarRegistroDuplicado()
        {
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodProdutosEcommerce { get; set; }
        public string CodProdutoIntegracao { get; set; }
        public string Descricao { get; set; }
        public decimal Preco { get; set; }
        public string TipoAnuncioIntegracao { get; set; }
        public string StatusAnuncioIntegracao { get; set; }
        public bool Excluir { get; set; }

        public virtual ICollection<TAB_ProdutosEcommerceAnunciosVariantes> TAB_ProdutosEcommerceAnunciosVariantes { get; set; }
    }
}
