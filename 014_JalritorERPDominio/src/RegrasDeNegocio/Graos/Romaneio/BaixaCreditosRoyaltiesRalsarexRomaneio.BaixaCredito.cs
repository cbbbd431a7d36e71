using System.Linq;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio
{
    public partial class BaixaCreditosRoyaltiesRalsarexRomaneio
    {
        /// <summary>
        /// The write-off of a ticket: its company (and that company's head office), its producer's
        /// document and its net weight, sent in the configured user's name. Null when the ticket
        /// does not exist.
        /// </summary>
        private BaixaCredito PopulaEntidadeBaixaCredito(int codRomaneio)
        {
            var romaneio = (from rom in _db.TAB_Romaneios
                            join emp in _db.TAB_Empresas on rom.CodEmpresas equals emp.Cod
                            join cli in _db.TAB_Clientes on rom.CodClientes equals cli.Cod
                            where rom.Cod == codRomaneio
                            select new { CNPJEmpresa = emp.CNPJ, DocumentoCliente = (cli.CPF ?? "") == "" ? cli.CNPJ : cli.CPF, rom.PesoLiquido }).FirstOrDefault();

            if (romaneio == null)
                return null;

            return new BaixaCredito
            {
                CNPJEmpresa = romaneio.CNPJEmpresa,
                CNPJEmpresaMatriz = BaixaCreditosRoyaltiesRalsarex.CNPJMatriz(_db, romaneio.CNPJEmpresa),
                DocumentoCliente = romaneio.DocumentoCliente,
                Quantidade = romaneio.PesoLiquido,
                Usuario = _configuracao?.Usuario
            };
        }
    }
}
