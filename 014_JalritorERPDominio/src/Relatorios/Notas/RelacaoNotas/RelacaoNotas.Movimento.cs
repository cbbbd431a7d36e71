/*
 * Builds the rows of the carrier report as a deferred query. Notes are joined to their company and
 * customer, then left-joined to weighing tickets, the carrier, cities and the pickup and delivery
 * addresses. The rows are projected into MV_MovimentoTransportador and then filtered by the
 * predicate MontaFiltros builds. Nothing reaches the database until the caller enumerates the
 * result, so any sorting or grouping the caller adds still runs in the same query. The filter is
 * applied after the projection, so MontaFiltros must be written against the model's fields, not
 * the tables'.
 */
using System.Linq;
using LinqKit;
using Jalritor.ERP.Dominio.Relatorios.Notas.RelacaoNotas.ModelView;

namespace Jalritor.ERP.Dominio.Relatorios.Notas.RelacaoNotas
{
    public partial class RelacaoNotas
    {
        /// <summary>
        /// The notes of the filter with their carrier: one row per weighing ticket (romaneio) of the
        /// note, whose plate, net weight (kg) and freight per ton the row carries; a note without
        /// a ticket gives one row with its own net weight and no plate. Beside them the pickup
        /// address (else the company's) and the delivery address (else the customer's).
        /// </summary>
        private IQueryable<MV_MovimentoTransportador> MovimentoTransportador()
        {
            // The company and customer joins are inner joins, so a note whose company or customer
            // code finds no row is left out. Each from ... DefaultIfEmpty() is a left join that
            // yields null when nothing matches. The ticket join repeats the note once per ticket:
            // a note with three tickets gives three rows that carry the same note fields, and only
            // the fields taken from the ticket differ. The customer and city of each address are
            // looked up through ret and ent, so they come only when that address exists.
            var movimento = from nt in _db.TAB_Notas
                            join emp in _db.TAB_Empresas on nt.CodEmpresas equals emp.Cod
                            join cli in _db.TAB_Clientes on nt.CodClientes equals cli.Cod
                            from rom in _db.TAB_Romaneios.Where(r => r.CodNotas == nt.Cod).DefaultIfEmpty()
                            from tra in _db.TAB_Clientes.Where(t => t.Cod == nt.CodTransportadores).DefaultIfEmpty()
                            from cidEmp in _db.TAB_Cidades.Where(c => c.Cod == emp.CodCidades).DefaultIfEmpty()
                            from cidCli in _db.TAB_Cidades.Where(c => c.Cod == cli.CodCidades).DefaultIfEmpty()
                            from ret in _db.TAB_ClientesEnderecos.Where(e => e.Cod == nt.CodClientesEnderecosRetirada).DefaultIfEmpty()
                            from cliRet in _db.TAB_Clientes.Where(c => c.Cod == ret.CodClientes).DefaultIfEmpty()
                            from cidRet in _db.TAB_Cidades.Where(c => c.Cod == ret.CodCidades).DefaultIfEmpty()
                            from ent in _db.TAB_ClientesEnderecos.Where(e => e.Cod == nt.CodClientesEnderecos).DefaultIfEmpty()
                            from cliEnt in _db.TAB_Clientes.Where(c => c.Cod == ent.CodClientes).DefaultIfEmpty()
                            from cidEnt in _db.TAB_Cidades.Where(c => c.Cod == ent.CodCidades).DefaultIfEmpty()
                            select new MV_MovimentoTransportador
                            {
                                // Without a ticket, Placa is null, FreteTonelada is 0 and
                                // Quantidade is the note's PesoLiquido. With a ticket, Quantidade
                                // is the ticket's PesoLiquido cast to decimal, or 0 when that is
                                // null; tickets of 18000 and 12000 kg give two rows of 18000 and
                                // 12000. TipoPessoa true picks the CNPJ, and false or null picks
                                // the CPF. Fields of ret, ent and cidRet are read without a null
                                // test, which holds only while the projection is translated to
                                // SQL, where a missing address gives null columns. Run in memory,
                                // it would throw. Missing address codes become 0.
                                CodEmpresas = nt.CodEmpresas,
                                CodClientes = nt.CodClientes,
                                CodUsuarios = nt.CodUsuariosCriacao,
                                CodVendedores = nt.CodVendedor,
                                CodNaturezaOperacao = nt.CodNaturezaOperacao,
                                NumeroNota = nt.NumeroNota,
                                DataEmissao = nt.DataEmissao,
                                Serie = nt.Serie,
                                Tipo = nt.Tipo,
                                Situacao = nt.Situacao,
                                Placa = rom != null ? rom.Placa : null,
                                Quantidade = rom != null ? (decimal)(rom.PesoLiquido ?? 0) : (nt.PesoLiquido ?? 0),
                                FreteTonelada = rom != null ? rom.ValorFreteTonelada ?? 0 : 0,
                                CodTransportadores = nt.CodTransportadores,
                                DescricaoTransportador = tra != null ? tra.Descricao : null,
                                CodClientesEnderecosRetirada = nt.CodClientesEnderecosRetirada ?? 0,
                                NomeLocalRetirada = ret != null ? cliRet.Descricao : null,
                                CNPJCPFLocalRetirada = ret != null ? (cliRet.TipoPessoa == true ? cliRet.CNPJ : cliRet.CPF) : null,
                                EnderecoLocalRetirada = ret.Endereco,
                                EnderecoNumeroLocalRetirada = ret.EnderecoNumero,
                                EnderecoComplementoLocalRetirada = ret.EnderecoComplemento,
                                BairroLocalRetirada = ret.Bairro,
                                CidadeLocalRetirada = cidRet.Descricao,
                                EstadoLocalRetirada = cidRet.Estado,
                                CEPLocalRetirada = ret.CEP,
                                NomeEmpresa = emp.RazaoSocial,
                                CNPJEmpresa = emp.CNPJ,
                                EnderecoEmpresa = emp.Endereco,
                                EnderecoNumeroEmpresa = emp.EnderecoNr,
                                EnderecoComplementoEmpresa = string.Empty,
                                BairroEmpresa = emp.Bairro,
                                CidadeEmpresa = cidEmp.Descricao,
                                EstadoEmpresa = cidEmp.Estado,
                                CEPEmpresa = emp.CEP,
                                CodClientesEnderecosEntrega = nt.CodClientesEnderecos ?? 0,
                                NomeLocalEntrega = ent != null ? cliEnt.Descricao : null,
                                CNPJCPFLocalEntrega = ent != null ? (cliEnt.TipoPessoa == true ? cliEnt.CNPJ : cliEnt.CPF) : null,
                                EnderecoLocalEntrega = ent.Endereco,
                                EnderecoNumeroLocalEntrega = ent.EnderecoNumero,
                                EnderecoComplementoLocalEntrega = ent.EnderecoComplemento,
                                BairroLocalEntrega = ent.Bairro,
                                CidadeLocalEntrega = cidEnt.Descricao,
                                EstadoLocalEntrega = cidEnt.Estado,
                                CEPLocalEntrega = ent.CEP,
                                NomeCliente = cli.Descricao,
                                CNPJCPFCliente = cli.TipoPessoa == true ? cli.CNPJ : cli.CPF,
                                EnderecoCliente = cli.Endereco,
                                EnderecoNumeroCliente = cli.EnderecoNumero,
                                EnderecoComplementoCliente = cli.EnderecoComplemento,
                                BairroCliente = cli.Bairro,
                                CidadeCliente = cidCli.Descricao,
                                EstadoCliente = cidCli.Estado,
                                CEPCliente = cli.CEP
                            };

            // AsExpandable lets LinqKit expand the predicate expression from MontaFiltros, and any
            // expressions it invokes, into one the query provider can translate.
            return movimento.AsExpandable().Where(MontaFiltros());
        }
    }
}
