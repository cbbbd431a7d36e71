/*
 * Builds one customer query without change tracking and narrows it by each filter given. It counts
 * the matches before paging, then loads one page in code order. The page's phones and e-mails come
 * in two more queries and are matched to each customer in memory to build the v2 shape.
 */
using System;
using System.Data.Entity;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.ApiControllers.Helpers;
using Jalritor.ERP.Dominio.Repositorio;
using v2 = Jalritor.ERP.Dominio.ApiControllers.Clientes.Entidades;

namespace Jalritor.ERP.Dominio.ApiControllers
{
    public partial class ClientesController
    {
        /// <summary>
        /// One page of customers in code order (pageSkip skipped, pageTake taken) in the v2 shape,
        /// with their phones and e-mails: those whose code, CPF or CNPJ is codCpfCnpj (all when it
        /// is blank) and whose change and registration dates fall within the bounds given.
        /// </summary>
        private ResultadoPaginadoHelper<v2.Clientes> PesquisarClientes(string codCpfCnpj,
            DateTime? dataAlteracao_max, DateTime? dataCadastro_max, DateTime? dataAlteracao_min, DateTime? dataCadastro_min,
            int pageSkip, int pageTake)
        {
            using (var db = new DataBaseEntities())
            {
                IQueryable<Repositorio.ModelERP.TAB_Clientes> consulta = db.TAB_Clientes.AsNoTracking();
                if (!string.IsNullOrWhiteSpace(codCpfCnpj))
                {
                    // The same text is tried as three keys: as the numeric code, and as the CPF
                    // and CNPJ text.
                    int cod = codCpfCnpj.Int();
                    consulta = consulta.Where(c => c.Cod == cod || c.CPF == codCpfCnpj || c.CNPJ == codCpfCnpj);
                }
                // Each bound is inclusive, and a null bound adds no filter.
                if (dataAlteracao_min.HasValue) consulta = consulta.Where(c => c.DataUltimaAlteracao >= dataAlteracao_min);
                if (dataAlteracao_max.HasValue) consulta = consulta.Where(c => c.DataUltimaAlteracao <= dataAlteracao_max);
                if (dataCadastro_min.HasValue) consulta = consulta.Where(c => c.DataCadastro >= dataCadastro_min);
                if (dataCadastro_max.HasValue) consulta = consulta.Where(c => c.DataCadastro <= dataCadastro_max);

                // The count runs before Skip and Take, so the total covers every match and not
                // just this page.
                int total = consulta.Count();
                // The code order keeps pages stable; for example, pageSkip 20 with pageTake 10
                // gives matches 21 to 30.
                var clientes = consulta.OrderBy(c => c.Cod).Skip(pageSkip).Take(pageTake).ToList();
                var codigos = clientes.Select(c => (int?)c.Cod).ToList();
                // The phones table serves several tables, so only rows tagged "TAB_Clientes"
                // belong to customers, and only the page's codes are loaded.
                var telefones = db.TAB_Telefones.AsNoTracking().Where(t => t.Tabela == "TAB_Clientes" && codigos.Contains(t.CodCadastro)).ToList();
                var emails = db.TAB_ClientesEmail.AsNoTracking().Where(e => codigos.Contains(e.CodClientes)).ToList();

                // Bloqueado is true only when the stored value is 1, and a phone with no kind
                // reads as kind 1. The payment address has no reference point.
                return new ResultadoPaginadoHelper<v2.Clientes>(pageSkip, pageTake, total, clientes.Select(c => new v2.Clientes
                {
                    Cod = c.Cod,
                    Nome = c.Descricao,
                    NomeFantasia = c.NomeFantasia,
                    EnderecoPrincipal = new v2.Enderecos { Endereco = c.Endereco, EnderecoNumero = c.EnderecoNumero, EnderecoComplemento = c.EnderecoComplemento, Bairro = c.Bairro, CodCidades = c.CodCidades, CEP = c.CEP, PontoReferencia = c.PontoReferencia },
                    EnderecoPagamento = new v2.Enderecos { Endereco = c.EnderecoPagamento, EnderecoNumero = c.EnderecoNumeroPagamento, EnderecoComplemento = c.EnderecoComplementoPagamento, Bairro = c.BairroPagamento, CodCidades = c.CodCidadesPagamento, CEP = c.CEPPagamento },
                    Bloqueado = c.Bloqueado == 1,
                    Ativo = c.Ativo,
                    Telefones = telefones.Where(t => t.CodCadastro == c.Cod).Select(t => new v2.Telefones { CodTelefonesTipos = t.CodTelefonesTipos ?? 1, Telefone = t.Descricao, DescricaoTelefone = t.DescricaoTelefone }).ToList(),
                    Emails = emails.Where(e => e.CodClientes == c.Cod).Select(e => new v2.Emails { Email = e.Email, Tipo = e.Tipo, Descricao = e.Descricao }).ToList()
                }).ToList());
            }
        }
    }
}
