// The chosen bills as the store receives them, with their link to the store and the customer's code
// there when they have one.
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Titulos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosECommerce
{
    public class ConsultarTitulosIntegrar
    {
        private DataBaseEntities _db;

        public ConsultarTitulosIntegrar(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The bills of the given codes, in code order, from the page skip/take. A bill not yet
        /// linked to the store has link code 0 and no store code.
        /// </summary>
        public List<MV_TitulosIntegrar> Consultar(List<int> codFinanceiroTitulos, int codECommerce, int skip, int take)
        {
            return (from tit in _db.TAB_FinanceiroTitulos
                    where codFinanceiroTitulos.Contains(tit.Cod)
                    from titEcom in _db.TAB_FinanceiroTitulosECommerce.Where(x => x.CodFinanceiroTitulos == tit.Cod && x.CodECommerce == codECommerce).DefaultIfEmpty()
                    orderby tit.Cod
                    select new MV_TitulosIntegrar
                    {
                        Cod = tit.Cod,
                        CodFinanceiroTitulosECommerce = titEcom == null ? 0 : titEcom.Cod,
                        Numero = tit.Numero,
                        Valor = tit.Valor ?? 0,
                        Observacoes = tit.ObservacaoHistorico,
                        ArquivoBoletoPDF = tit.ArquivoBoletoPDF,
                        DataPagamento = tit.DataPagamento,
                        DataProgramacao = tit.DataProgramacao,
                        CodigoTituloIntegracao = titEcom == null ? null : titEcom.CodigoTituloIntegracao,
                        CodigoClienteIntegracao = _db.TAB_ClientesECommerce.Where(cli => cli.CodClientes == tit.CodClientes && cli.CodECommerce == codECommerce)
                                                                           .Select(cli => cli.CodigoClienteIntegracao).FirstOrDefault()
                    }).Skip(skip).Take(take).ToList();
        }
    }
}
