// The stock types a nature of operation moves (TAB_NaturezaOperacao.TipoEstoque1..15: "+" adds to that
// stock type, "-" takes from it).
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.NaturezaOperacao
{
    public class TipoEstoque
    {
        private readonly DataBaseEntities _db;

        public TipoEstoque(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// True when the nature of operation takes from at least one stock type.
        /// </summary>
        public bool NaturezaOperacaoBaixaEstoque(int codNaturezaOperacao)
        {
            var nat = _db.TAB_NaturezaOperacao.Find(codNaturezaOperacao);
            if (nat == null)
                return false;
            return new[] { nat.TipoEstoque1, nat.TipoEstoque2, nat.TipoEstoque3, nat.TipoEstoque4, nat.TipoEstoque5, nat.TipoEstoque6, nat.TipoEstoque7, nat.TipoEstoque8,
                           nat.TipoEstoque9, nat.TipoEstoque10, nat.TipoEstoque11, nat.TipoEstoque12, nat.TipoEstoque13, nat.TipoEstoque14, nat.TipoEstoque15 }
                .Any(t => t != null && t.Trim() == "-");
        }
    }
}
