using System.Linq;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.AutorizacaoFaturamento
{
    public partial class BaixaCreditosRoyaltiesRalsarexAutorizacaoFaturamento
    {
        /// <summary>
        /// The write-off of a billing authorisation item: the authorisation's company (and that
        /// company's head office), its customer's document and the item's quantity, sent in the
        /// configured user's name. Null when the item or its authorisation does not exist.
        /// </summary>
        private BaixaCredito PopulaEntidadeBaixaCredito(int codAutorizacaoFaturamentoItens)
        {
            var item = (from itemAf in _db.TAB_AutorizacaoFaturamentoNewItens
                        join af in _db.TAB_AutorizacaoFaturamentoNew on itemAf.CodAutorizacaoFaturamentoNew equals af.Cod
                        join emp in _db.TAB_Empresas on af.CodEmpresas equals emp.Cod
                        join cli in _db.TAB_Clientes on af.CodClientes equals cli.Cod
                        where itemAf.Cod == codAutorizacaoFaturamentoItens
                        select new { CNPJEmpresa = emp.CNPJ, DocumentoCliente = (cli.CPF ?? "") == "" ? cli.CNPJ : cli.CPF, itemAf.Quantidade }).FirstOrDefault();

            if (item == null)
                return null;

            return new BaixaCredito
            {
                CNPJEmpresa = item.CNPJEmpresa,
                CNPJEmpresaMatriz = BaixaCreditosRoyaltiesRalsarex.CNPJMatriz(_db, item.CNPJEmpresa),
                DocumentoCliente = item.DocumentoCliente,
                Quantidade = (int?)item.Quantidade,
                Usuario = _configuracao?.Usuario
            };
        }
    }
}
