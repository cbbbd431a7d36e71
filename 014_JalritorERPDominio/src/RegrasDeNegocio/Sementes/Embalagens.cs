using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes
{
    /// <summary>
    /// Packaging rules for seed products. They only flag products whose group enables packaging
    /// blocking.
    /// </summary>
    public sealed class Embalagens
    {
        private readonly DataBaseEntities _db;

        public Embalagens(DataBaseEntities db)
        {
            // With a null context, the class creates and keeps its own.
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Valida se a embalagem informada é válida de acordo com a do lote selecionado do produto informado
        /// </summary>
        /// <param name="codigoProduto">Codigo do produto em questão</param>
        /// <param name="codEmpresas">Codigo da empresa ativa da sessão do usuário</param>
        /// <param name="codEmbalagens">Codigo da embalagem informada/selecionada pelo usuário</param>
        /// <param name="descricaoLote">Descricao do lote selecionado pelo usuário</param>
        /// <returns>Em caso de o código do produto <= 0 ou de o código da embalagem <= 0, ou se o produto informado não utiliza Grupo que requer bloqueio de embalagem, retorna FALSE. Busca a embalagem do lote, caso retorne 0 ou seja diferente da embalagem informada, retorna TRUE, caso contrário retorna FALSE</returns>
        public bool ValidarEmbalagemLote(int codigoProduto, int codEmpresas, int codEmbalagens, string descricaoLote)
        {
            if (codigoProduto <= 0 && codEmbalagens <= 0 && string.IsNullOrWhiteSpace(descricaoLote)) return false;

            // Products outside a blocking group are never flagged.
            if (!ProdutoRequerBloqueioEmbalagem(codigoProduto)) return false;

            var codEmbalagemLote = BuscarEmbalagemLote(codigoProduto, codEmpresas, descricaoLote);

            // True means a mismatch. For example, lot packaging 5 with informed 7 gives true, and
            // informed 5 gives false. A lot with no packaging (0) is never flagged.
            return codEmbalagemLote != 0 && !(codEmbalagemLote == codEmbalagens);
        }
        
        /// <summary>
        /// Valida se a quantidade informada é válida de acordo com a embalagem informada para o produto em questão
        /// </summary>
        /// <param name="codProdutos">Codigo do produto em questão</param>
        /// <param name="codigoEmbalagem">Codigo da embalagem informada/selecionada pelo usuário</param>
        /// <param name="quantidade">Quantidade do produto informada pelo usuário</param>
        /// <returns>Em caso de o código do produto <= 0 ou de o código da embalagem <= 0, ou caso a quantidade informada <= 0, ou se o produto informado não utiliza Grupo que requer bloqueio de embalagem, retorna FALSE. Busca a quantidade da embalagem informada, caso retorne TRUE, caso contrário retorna FALSE</returns>
        public bool ValidarQuantidadePorIncompativelEmbalagem(int codProdutos, int codigoEmbalagem, decimal quantidade)
        {
            // Non-positive codes or quantity return false, so nothing is flagged.
            if (!(codProdutos > 0 && codigoEmbalagem > 0) || !(quantidade > 0)) return false;

            if (!ProdutoRequerBloqueioEmbalagem(codProdutos)) return false;

            // Only packages with Tipo 1 and a positive Quantidade count. Otherwise the value is 0,
            // which disables the check below.
            var embalagem = _db.TAB_Embalagens.AsNoTracking().Where(e => e.Cod == codigoEmbalagem && e.Tipo == 1 && e.Quantidade > (decimal?)0)
                .Select(e => e.Quantidade ?? 0).FirstOrDefault();

            // True means the quantity is not a whole number of packages.
            return QuantidadeIncompativelComEmbalagem(quantidade, embalagem);
        }

        /// <summary>
        /// Busca a embalagem do lote do registro da lote detalhe ativa da tabela de acordo com o filtro passado
        /// </summary>
        /// <param name="codigoProduto">Codigo do produto em questão</param>
        /// <param name="codEmpresas">Codigo da empresa ativa da sessão do usuário</param>
        /// <param name="descricaoLote">Descricao do lote selecionado pelo usuário</param>
        /// <returns>Retorna o código da embalagem caso exista, caso contrário retorna 0</returns>
        public int BuscarEmbalagemLote(int codigoProduto, int codEmpresas, string descricaoLote)
        {
            if (codigoProduto <= 0 && codEmpresas <= 0 && string.IsNullOrWhiteSpace(descricaoLote)) return 0;

            var query = _db.TAB_ProdutosLotesDetalhes.AsNoTracking()
                .Where(ltd => ltd.CodProdutos == codigoProduto && ltd.Lote == descricaoLote);

            // The company filter applies only when the general configuration enables per-company
            // lot details.
            if (Evvavex.Util.ConversorHelper.Bool(_db.ConfGeral?.ControlarProdutosLotesDetalhesEmpresas))
                query = query.Where(ltd => ltd.CodEmpresas == codEmpresas);

            // When several rows match, the first one wins. No match yields 0, which
            // ValidarEmbalagemLote treats as nothing to compare.
            return query.AsNoTracking().Select(ltd => (int?)ltd.CodEmbalagens).FirstOrDefault() ?? 0;
        }
        
        /// <summary>
        /// Valida se o produto informado utiliza grupo que deve bloquear embalagem
        /// </summary>
        /// <param name="codProduto">Código do produto</param>
        /// <returns>Retorna TRUE caso o produto utilize grupo que deve bloquear quantidade diferente da embalagem. Caso contrário retorna FALSE</returns>
        private bool ProdutoRequerBloqueioEmbalagem(int codProduto)
        {
            // The product's group must have sale blocking, Classificacao 2 and packaging control
            // all set. An unknown product code returns false.
            return _db.TAB_ProdutosGrupos.Join(
                    _db.TAB_Produtos,
                    pg => pg.Cod,
                    prod => prod.CodProdutosGrupos,
                    (pg, prod) => new { pg, prod })
                .Where(x => x.prod.Cod == codProduto && x.pg.BloquearVendasQuantidadesDiferentesEmbalagem && x.pg.Classificacao == 2 && x.pg.UtilizaControleDeEmbalagens)
                .Select(x => x.prod)
                .Any();
        }

        /// <summary>
        /// Package 25 with quantity 60 leaves 10, so it is incompatible; 75 leaves 0, so it is
        /// compatible. A package quantity of 0 returns false before the modulo, which avoids a
        /// DivideByZeroException.
        /// </summary>
        private bool QuantidadeIncompativelComEmbalagem(decimal quantidade, decimal quantidadeEmbalagem) => quantidadeEmbalagem > 0 && quantidade % quantidadeEmbalagem != 0;

        public static string MensagemEmbalagemDiferenteLote(int codProduto, string descricaoLote)
            => $"Produto {codProduto} de lote [{descricaoLote}], possui embalagem informada diferente da embalagem do lote.";

        public static string MensagemQuantidadeDiferenteEmbalagem(int codProduto, decimal quantidadeEmbalagem)
            => $"Quantidade informada no produto {codProduto} não é correspondente a embalagens fechadas. Quantidade por embalagem [{quantidadeEmbalagem}]";
    }
}
