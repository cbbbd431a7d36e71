using Evvavex.RegrasPromocoes.Entidades;
using Evvavex.Util;
using System.Collections.Generic;
using System.Linq;

namespace Evvavex.RegrasPromocoes
{
    /// <summary>
    /// Each generated entry is a 0/1 flag triple saying which of product group, brand and price
    /// type a search should match on. Entries are not rule codes.
    /// </summary>
    public class CombinacoesRegrasGrupos
    {
        private List<MV_RegrasCombinacoesGrupos> _regrasCombinacoesGrupos;
        private const int _tamanhoVetorCombinacoes = 3;

        public CombinacoesRegrasGrupos()
        { }

        /// <summary>
        /// Retorna uma lista de regras de promoções dos grupos de produtos possíveis na busca apenas de regras de promoções do tipo grupo de produtos.
        /// </summary>
        /// <param name="regras">Lista de regras de promocoes</param>
        /// <returns>Lista de regras de promocoes</returns>
        public List<MV_RegrasCombinacoesGrupos> RetornaRegrasCombinacoesGrupos(List<Regras> regras)
        {
            _regrasCombinacoesGrupos = new List<MV_RegrasCombinacoesGrupos>();
            // Three slots, one per criterion, so the recursion yields 2^3 = 8 triples before
            // filtering.
            int[] vetorCombinacoes = new int[_tamanhoVetorCombinacoes];
            GeraCombinacoesRegrasPromocaoGrupos(vetorCombinacoes, posicaoVetor: 0);
            RemoveRegrasDesnecessarias(regras);
            OrdenaRegrasPromocoes();

            return _regrasCombinacoesGrupos;
        }

        /// <summary>
        /// Gera todas as possibilidades de regras de promoções do grupo de produtos.
        /// </summary>
        /// <param name="vetorCombinacoes">Vetor de combinações</param>
        /// <param name="posicaoVetor">Posição no vetor de combinções</param>
        private void GeraCombinacoesRegrasPromocaoGrupos(int[] vetorCombinacoes, int posicaoVetor)
        {
            // Once all three slots are set, the triple is recorded. The array is reused, so its
            // values are copied into bytes here.
            if (posicaoVetor == _tamanhoVetorCombinacoes)
            {
                _regrasCombinacoesGrupos.Add(new MV_RegrasCombinacoesGrupos()
                {
                    CodProdutosGrupos = ConversorHelper.Byte(vetorCombinacoes[0].ToString()),
                    CodProdutosMarcas = ConversorHelper.Byte(vetorCombinacoes[1].ToString()),
                    CodProdutosPrecosTipos = ConversorHelper.Byte(vetorCombinacoes[2].ToString())
                });
            }
            else
            {
                // Setting 0 before 1 at each level produces the triples in binary counting order,
                // from 000 up to 111. The final order is fixed later by sorting.
                vetorCombinacoes[posicaoVetor] = 0;
                GeraCombinacoesRegrasPromocaoGrupos(vetorCombinacoes, posicaoVetor + 1);
                vetorCombinacoes[posicaoVetor] = 1;
                GeraCombinacoesRegrasPromocaoGrupos(vetorCombinacoes, posicaoVetor + 1);
            }
        }

        /// <summary>
        /// Remove regras de promocoes do tipo grupo de produtos que não devem existir.
        /// </summary>
        /// <param name="regrasPromocoes">Lista de regras de promocoes</param>
        private void RemoveRegrasDesnecessarias(List<Regras> regrasPromocoes)
        {
            // A criterion that no rule fills (code > 0) cannot match anything, so every triple
            // that searches by it is dropped. With an empty rule list all eight triples end up
            // removed.
            if (regrasPromocoes.Where(x => x.CodProdutosGrupos > 0).FirstOrDefault() == null)
                _regrasCombinacoesGrupos.RemoveAll(x => x.CodProdutosGrupos == 1);

            if (regrasPromocoes.Where(x => x.CodProdutosMarcas > 0).FirstOrDefault() == null)
                _regrasCombinacoesGrupos.RemoveAll(x => x.CodProdutosMarcas == 1);

            if (regrasPromocoes.Where(x => x.CodProdutosPrecosTipos > 0).FirstOrDefault() == null)
                _regrasCombinacoesGrupos.RemoveAll(x => x.CodProdutosPrecosTipos == 1);

            // The all-zero triple would match regardless of group, brand or price type, so it is
            // always excluded.
            _regrasCombinacoesGrupos.RemoveAll(x => x.CodProdutosGrupos == 0 && x.CodProdutosMarcas == 0
                                                    && x.CodProdutosPrecosTipos == 0);
        }

        /// <summary>
        /// Ordena regras de promocoes.
        /// </summary>
        private void OrdenaRegrasPromocoes()
        {
            // Sorting by group, then brand, then price type, all descending, puts the most
            // specific combinations first. For example 111 comes before 110, which comes before
            // 101.
            _regrasCombinacoesGrupos = _regrasCombinacoesGrupos.OrderByDescending(x => x.CodProdutosGrupos).ThenByDescending(x => x.CodProdutosMarcas)
                                                                                                           .ThenByDescending(x => x.CodProdutosPrecosTipos)
                                                                                                           .ToList();
        }
    }
}
