/*
 * Moves one component to another component's position in a formulation's ordered list, and shifts
 * the components between them by one place so the sequence has no gaps. Both positions are read
 * from TAB_ProdutosFormulacoesComponentes through the context given to the constructor, or one
 * created there. The shifted rows and the moved row are marked modified, and a single SaveChanges
 * writes them together.
 */
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Componentes
{
    public class ReordenarFormulacoesComponentes
    {
        private DataBaseEntities _db;

        public ReordenarFormulacoesComponentes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Example with orders 1 to 5: moving the component at 4 onto the one at 2 adds one to rows
        /// 2 and 3 and gives the moved row 2. Moving 2 onto 4 subtracts one from rows 3 and 4 and
        /// gives the moved row 4.
        /// </summary>
        public void Reordenar(int codComponentesOrigem, int codComponentesDestino, int codProdutosFormulacoes)
        {
            try
            {
                var componentes = (from x in _db.TAB_ProdutosFormulacoesComponentes
                                   where x.CodProdutosFormulacoes == codProdutosFormulacoes && x.CodComponentes == codComponentesOrigem
                                   select x).FirstOrDefault();

                int ordemOrigem = ConversorHelper.Int(componentes?.Ordem);
                int ordemDestino = (from x in _db.TAB_ProdutosFormulacoesComponentes
                                    where x.CodProdutosFormulacoes == codProdutosFormulacoes && x.CodComponentes == codComponentesDestino
                                    select x.Ordem ?? 0).FirstOrDefault();

                // A missing component or a null Ordem reads as 0, so nothing changes then. Nothing
                // changes either when both orders are equal.
                if ((ordemOrigem != ordemDestino && ordemOrigem != 0) && ordemDestino != 0)
                {
                    if (ordemOrigem > ordemDestino)
                    {
                        var componentes2 = (from x in _db.TAB_ProdutosFormulacoesComponentes
                                            where x.CodProdutosFormulacoes == codProdutosFormulacoes && x.Ordem >= ordemDestino && x.Ordem < ordemOrigem
                                            select x).ToList();

                        foreach (var item in componentes2)
                        {
                            item.Ordem = item.Ordem + 1;
                            _db.Entry(item).Property(x => x.Ordem).IsModified = true;
                        }
                    }
                    else
                    {
                        var componentes2 = (from x in _db.TAB_ProdutosFormulacoesComponentes
                                            where x.CodProdutosFormulacoes == codProdutosFormulacoes && x.Ordem > ordemOrigem && x.Ordem <= ordemDestino
                                            select x).ToList();

                        foreach (var item in componentes2)
                        {
                            item.Ordem = item.Ordem - 1;
                            _db.Entry(item).Property(x => x.Ordem).IsModified = true;
                        }
                    }

                    componentes.Ordem = ordemDestino;
                    _db.Entry(componentes).Property(x => x.Ordem).IsModified = true;
                    _db.SaveChanges();
                }
            }
            catch (RegraDeNegocioException re)
            {
                // Only business rule exceptions are rewrapped, and only their message is kept;
                // other exceptions pass through unchanged.
                throw new RegraDeNegocioException(re.Message);
            }
        }
    }
}
