// The part of the Giver routine that selects the notes to send (RetornaNotas).
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.Giver.Entidades;
using Nota = Jalritor.Integracoes.Giver.Entidades.Nota;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas
{
    public partial class RotinasAutomaticasGiverController
    {
        /// <summary>
        /// The routine company's notes of its operation natures that Giver has not received yet,
        /// oldest first, with customer (address, phones), seller and items; the settings'
        /// final-consumer customer goes anonymous. A nature whose NF-e purpose is 4 (return) marks
        /// the note as a return. No payment forms are read, so the sender posts the whole value as
        /// one payment.
        /// </summary>
        private List<Nota> RetornaNotas(TAB_RotinasAutomaticasGiver configuracao)
        {
            // The nature codes and company are copied to locals for the query. An empty natures
            // list matches no note.
            var naturezas = configuracao.TAB_RotinasAutomaticasGiverNaturezasOperacoes.Select(x => x.CodNaturezasOperacoes).ToList();
            int codEmpresas = configuracao.CodEmpresas;
            // The settings' final-consumer customer stands for anonymous sales.
            int codConsumidorFinal = _db.ConfGeral.CodClientesConsumidorFinal ?? 0;

            // Notes are read once, ordered by emission date and then code, so notes with the same
            // date keep a fixed order. Customers, sellers and items are then loaded in three batch
            // queries keyed by the collected codes and joined in memory. This avoids a query per
            // note.
            var notas = (from nt in _db.TAB_Notas
                         where nt.CodEmpresas == codEmpresas && naturezas.Contains(nt.CodNaturezaOperacao) && (nt.IntegradaGiver ?? false) == false
                         orderby nt.DataEmissao, nt.Cod
                         select new
                         {
                             nt.Cod,
                             nt.NumeroNota,
                             nt.Serie,
                             nt.NFeID,
                             nt.DataEmissao,
                             nt.ValorContabil,
                             nt.Situacao,
                             EmpresaCPFCNPJ = nt.TAB_Empresas.CNPJ,
                             Devolucao = nt.TAB_NaturezaOperacao.FinalidadeNFe == 4,
                             nt.CodClientes,
                             nt.CodVendedor
                         }).ToList();

            // Distinct keeps the IN lists short. Notes without a seller add no seller code.
            var codNotas = notas.Select(x => x.Cod).ToList();
            var codClientes = notas.Select(x => x.CodClientes).Distinct().ToList();
            var codVendedores = notas.Where(x => x.CodVendedor != null).Select(x => x.CodVendedor.Value).Distinct().ToList();

            // Keyed by customer code for the lookups below. City and state come from two
            // subqueries on the same city and are null when the city is not found. All of the
            // customer's phones are included, whatever their type.
            var clientes = (from cli in _db.TAB_Clientes
                            where codClientes.Contains(cli.Cod)
                            select new
                            {
                                cli.Cod,
                                cli.Descricao,
                                cli.CPF,
                                cli.CNPJ,
                                cli.Email,
                                cli.Sexo,
                                cli.DataNascimento,
                                cli.Endereco,
                                cli.EnderecoNumero,
                                cli.EnderecoComplemento,
                                cli.Bairro,
                                Cidade = _db.TAB_Cidades.Where(c => c.Cod == cli.CodCidades).Select(c => c.Descricao).FirstOrDefault(),
                                Estado = _db.TAB_Cidades.Where(c => c.Cod == cli.CodCidades).Select(c => c.Estado).FirstOrDefault(),
                                cli.CEP,
                                Telefones = _db.TAB_Telefones.Where(tel => tel.CodCadastro == cli.Cod && tel.Tabela == "TAB_Clientes")
                                    .Select(tel => new ClienteTelefone { CodTelefonesTipos = tel.CodTelefonesTipos ?? 0, Descricao = tel.Descricao }).ToList()
                            }).ToList().ToDictionary(x => x.Cod);

            // Each seller object is shared by every note of that seller. Ativo is false when the
            // column is null.
            var vendedores = _db.TAB_Funcionarios.Where(f => codVendedores.Contains(f.Cod))
                .Select(f => new Vendedor { Cod = f.Cod, Descricao = f.Descricao, Ativo = f.Ativo ?? false, CPFCNPJ = f.CPF })
                .ToList().ToDictionary(x => x.Cod);

            // Each item keeps its note code so the items can be split per note in memory. The
            // inner join drops items without a product.
            var itens = (from it in _db.TAB_NotasItens
                         join prod in _db.TAB_Produtos on it.CodProdutos equals prod.Cod
                         where codNotas.Contains(it.CodNotas ?? 0)
                         select new
                         {
                             CodNotas = it.CodNotas ?? 0,
                             Item = new Item
                             {
                                 Cod = prod.Cod,
                                 Descricao = prod.Descricao,
                                 Referencia = prod.Referencia,
                                 Grupo = _db.TAB_ProdutosGrupos.Where(g => g.Cod == prod.CodProdutosGrupos).Select(g => g.Descricao).FirstOrDefault(),
                                 Unidade = prod.UnidadeVenda,
                                 Quantidade = it.QuantidadeLiquida,
                                 PrecoTabela = it.PrecoTabela ?? 0,
                                 ValorUnitario = it.ValorUnitario ?? 0,
                                 DataCadastro = prod.DataCadastro ?? DateTime.MinValue,
                                 DataUltimaAlteracao = prod.DataUltimaAlteracao ?? DateTime.MinValue
                             }
                         }).ToList();

            // For each note, every loaded item is scanned to pick its own. Situacao falls back to
            // "N" and ValorContabil to 0 when null.
            return notas.Select(nt =>
            {
                var nota = new Nota
                {
                    Cod = nt.Cod,
                    NumeroNota = nt.NumeroNota,
                    Serie = nt.Serie,
                    NFeID = nt.NFeID,
                    EmpresaCPFCNPJ = nt.EmpresaCPFCNPJ,
                    DataEmissao = nt.DataEmissao,
                    ValorContabil = nt.ValorContabil ?? 0,
                    Situacao = nt.Situacao ?? "N",
                    Devolucao = nt.Devolucao,
                    Itens = itens.Where(x => x.CodNotas == nt.Cod).Select(x => x.Item).ToList()
                };

                // Cliente stays null when the note's customer was not loaded. CPFCNPJ takes the
                // CPF unless it is blank, then the CNPJ. Sexo maps to "M" or "F" and to null for
                // any other value.
                if (clientes.TryGetValue(nt.CodClientes, out var cli))
                {
                    nota.Cliente = new Cliente
                    {
                        Cod = cli.Cod,
                        Descricao = cli.Descricao,
                        CPFCNPJ = string.IsNullOrWhiteSpace(cli.CPF) ? cli.CNPJ : cli.CPF,
                        Email = cli.Email,
                        Sexo = cli.Sexo == (byte)Sexo.Masculino ? "M" : cli.Sexo == (byte)Sexo.Feminino ? "F" : null,
                        DataNascimento = cli.DataNascimento ?? DateTime.MinValue,
                        Endereco = cli.Endereco,
                        EnderecoNumero = cli.EnderecoNumero,
                        EnderecoComplemento = cli.EnderecoComplemento,
                        EnderecoBairro = cli.Bairro,
                        EnderecoCidade = cli.Cidade,
                        EnderecoEstado = cli.Estado,
                        EnderecoCEP = cli.CEP,
                        ConsumidorFinal = cli.Cod == codConsumidorFinal,
                        Telefones = cli.Telefones
                    };
                }

                // The seller is set only when the note has one and it was found among the loaded
                // sellers.
                if (nt.CodVendedor != null && vendedores.TryGetValue(nt.CodVendedor.Value, out var vendedor))
                    nota.Vendedor = vendedor;

                return nota;
            }).ToList();
        }
    }
}
