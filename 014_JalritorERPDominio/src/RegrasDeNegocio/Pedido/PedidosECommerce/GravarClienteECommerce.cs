/*
 * Turns the buyer of an e-commerce order into an MV_Clientes record and hands it to GravarCliente,
 * which saves it as a new client or as an update of an existing one. Gravar can first uppercase
 * the buyer data, then copies identity and address fields with accents removed and resolves city
 * names to codes from TAB_Cidades. It fills the billing address from the main address or from its
 * own, and collects only the new phone numbers. Fields it does not supply are marked through their
 * ...Modified flags set to false. One DataBaseEntities context serves the lookups and the save,
 * and TabelasEmUso.Liberar runs on it in the finally block.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ECommerces.Entidades;
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce
{
    public class GravarClienteECommerce
    {
        /// <summary>
        /// Context used for the city and phone queries and passed on to GravarCliente, so all of
        /// them share it.
        /// </summary>
        private DataBaseEntities db;

        /// <summary>
        /// Uses the given context, or creates a new one when db is null.
        /// </summary>
        public GravarClienteECommerce(DataBaseEntities db = null, int? codEcommerce = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// A codClientes above zero means editing the client with that code; zero or less builds a
        /// new client. Throws RegraDeNegocioException when the main or billing city cannot be
        /// found.
        /// </summary>
        public TAB_Clientes Gravar(Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido, int? codEcommerce = null, Int32 codClientes = 0)
        {
            MV_Clientes cliente = new MV_Clientes();

            Int32 codCidades = 0;
            string uf = String.Empty;

            // ConverteMaiusculas changes the pedido object itself, so the caller sees the
            // uppercased values afterwards.
            if (pedido.ImportarInformacoesClientesLetraMaiuscula.GetValueOrDefault())
                ConverteMaiusculas(pedido);

            try
            {
                // On edit, Ativo and Cliente are marked not modified; only a new client gets both
                // set to true.
                if (codClientes > 0)
                {
                    cliente.Edit = true; ;
                    cliente.Cod = codClientes;

                    cliente.AtivoModified = false;
                    cliente.ClienteModified = false;
                }
                else
                {
                    cliente.Edit = false;
                    cliente.Ativo = true;
                    cliente.Cliente = true;
                }

                // TipoPessoa false goes with Fisica and the CPF; true goes with the CNPJ, and a
                // birth date is never sent for it.
                if (pedido.Comprador.TipoPessoa == TipoPessoa.Fisica)
                {
                    cliente.TipoPessoa = false;
                    cliente.CpfCnpj = pedido.Comprador.CPF;

                    // A birth date equal to DateTime.MinValue counts as absent and is marked not
                    // modified.
                    if (pedido.Comprador.DataNascimento.Date() != DateTime.MinValue)
                        cliente.DataNascimento = pedido.Comprador.DataNascimento;
                    else
                        cliente.DataNascimentoModified = false;
                }
                else
                {
                    cliente.TipoPessoa = true;
                    cliente.CpfCnpj = pedido.Comprador.CNPJ;
                    cliente.DataNascimentoModified = false;
                }

                cliente.CodEcommerce = codEcommerce;
                cliente.Descricao = pedido.Comprador.Nome.RemoveAcentos();
                cliente.Endereco = pedido.Comprador.EnderecoDefault.Logradouro.RemoveAcentos();
                cliente.EnderecoNumero = pedido.Comprador.EnderecoDefault.Numero.RemoveAcentos();
                cliente.Bairro = pedido.Comprador.EnderecoDefault.Bairro.RemoveAcentos();
                cliente.CEP = pedido.Comprador.EnderecoDefault.CEP;

                if (!String.IsNullOrEmpty(pedido.Comprador.EnderecoDefault.Complemento))
                {
                    // The complement is cut to at most its first 60 characters before accents are
                    // removed.
                    string complemento = TextoHelper.Substring(pedido.Comprador.EnderecoDefault.Complemento, 0, 60).RemoveAcentos();
                    cliente.EnderecoComplemento = complemento;
                }
                else
                    cliente.EnderecoComplementoModified = false;

                if (!String.IsNullOrEmpty(pedido.Comprador.EnderecoDefault.PontoReferencia))
                    cliente.PontoReferencia = pedido.Comprador.EnderecoDefault.PontoReferencia.RemoveAcentos();
                else
                    cliente.PontoReferenciaModified = false;

                cliente.Estado = pedido.Comprador.EnderecoDefault.Estado;

                // A two-letter state is used as the UF after uppercasing, for example "sp" becomes
                // "SP". Any other text is parsed into EstadosBrasileiros, and the enum name,
                // uppercased, is used instead.
                if (cliente.Estado.Length == 2)
                    uf = cliente.Estado.ToUpper();
                else
                    uf = cliente.Estado.RetornaEnum<EstadosBrasileiros>().ToString().ToUpper();

                // Loads every city of the state into memory. The match below strips apostrophes,
                // uppercases and removes accents on both sides, so "Santa Bárbara d'Oeste" matches
                // a stored "SANTA BARBARA DOESTE". FirstOrDefault gives 0 when nothing matches,
                // which raises the exception below.
                List<MV_Cidades> cidadesEstado = (from cid in db.TAB_Cidades where cid.Estado.ToUpper() == uf select new MV_Cidades { Cod = cid.Cod, Descricao = cid.Descricao }).ToList();
                codCidades = cidadesEstado.Where(x => x.Descricao.Replace("'", String.Empty).ToUpper().RemoveAcentos() == pedido.Comprador.EnderecoDefault.Cidade.Replace("'", String.Empty).ToUpper().RemoveAcentos()).Select(x => x.Cod).FirstOrDefault();

                if (codCidades == 0)
                    throw new RegraDeNegocioException("Cidade do cliente não localizada. Verifique se a cidade '" + pedido.Comprador.EnderecoDefault.Cidade.ToUpper() + " - " + uf + "' está cadastrada.");

                cliente.CodCidades = codCidades;
                cliente.Email = pedido.Comprador.Email;

                // With no billing address, or a blank billing street, the main address, number,
                // district, CEP and city are reused for billing.
                if (pedido.Comprador.EnderecoPagamento == null || String.IsNullOrWhiteSpace(pedido.Comprador.EnderecoPagamento.Logradouro))
                {
                    cliente.UtilizarEnderecoPrincipalCobranca = true;
                    cliente.EnderecoPagamento = cliente.Endereco;
                    cliente.EnderecoNumeroPagamento = cliente.EnderecoNumero;
                    cliente.BairroPagamento = cliente.Bairro;
                    cliente.CEPPagamento = cliente.CEP;
                    cliente.CodCidadesPagamento = codCidades;

                    // The complement is copied only when the main complement was set above;
                    // otherwise billing complement is marked not modified.
                    if (cliente.EnderecoComplementoModified)
                        cliente.EnderecoComplementoPagamento = TextoHelper.Substring(cliente.EnderecoComplemento, 0, 60);
                    else
                        cliente.EnderecoComplementoPagamentoModified = false;
                }
                else
                {
                    cliente.UtilizarEnderecoPrincipalCobranca = false;

                    if (!String.IsNullOrEmpty(pedido.Comprador.EnderecoPagamento.Logradouro))
                        cliente.EnderecoPagamento = pedido.Comprador.EnderecoPagamento.Logradouro.RemoveAcentos();
                    else
                        cliente.EnderecoPagamentoModified = false;

                    if (!String.IsNullOrEmpty(pedido.Comprador.EnderecoPagamento.Numero))
                        cliente.EnderecoNumeroPagamento = pedido.Comprador.EnderecoPagamento.Numero.RemoveAcentos();
                    else
                        cliente.EnderecoNumeroPagamentoModified = false;

                    if (!String.IsNullOrEmpty(pedido.Comprador.EnderecoPagamento.Complemento))
                        cliente.EnderecoComplementoPagamento = TextoHelper.Substring(pedido.Comprador.EnderecoPagamento.Complemento, 0, 60).RemoveAcentos();
                    else
                        cliente.EnderecoComplementoPagamentoModified = false;

                    if (!String.IsNullOrEmpty(pedido.Comprador.EnderecoPagamento.Bairro))
                        cliente.BairroPagamento = pedido.Comprador.EnderecoPagamento.Bairro.RemoveAcentos();
                    else
                        cliente.BairroPagamentoModified = false;

                    if (!string.IsNullOrEmpty(pedido.Comprador.EnderecoPagamento.CEP))
                        cliente.CEPPagamento = pedido.Comprador.EnderecoPagamento.CEP;
                    else
                        cliente.CEPPagamentoModified = false;

                    // uf is overwritten with the billing state, and the error message below
                    // reports that value.
                    if (pedido.Comprador.EnderecoPagamento.Estado.Length == 2)
                        uf = pedido.Comprador.EnderecoPagamento.Estado.ToUpper();
                    else
                        uf = pedido.Comprador.EnderecoPagamento.Estado.RetornaEnum<EstadosBrasileiros>().ToString().ToUpper();

                    cidadesEstado = (from cid in db.TAB_Cidades where cid.Estado.ToUpper() == uf select new MV_Cidades { Cod = cid.Cod, Descricao = cid.Descricao }).ToList();
                    // Unlike the main-city match, apostrophes are not stripped here, so they must
                    // agree for a billing city to be found.
                    codCidades = cidadesEstado.Where(x => x.Descricao.ToUpper().RemoveAcentos() == pedido.Comprador.EnderecoPagamento.Cidade.ToUpper().RemoveAcentos()).Select(x => x.Cod).FirstOrDefault();

                    if (codCidades == 0)
                        throw new RegraDeNegocioException("Cidade de pagamento não localizada. Verifique se a cidade '" + pedido.Comprador.EnderecoPagamento.Cidade.ToUpper() + " - " + uf + "' está cadastrada.");

                    cliente.CodCidadesPagamento = codCidades;
                }

                // A vendor is assigned only when the order carries a positive CodFuncionarios.
                if (pedido.CodFuncionarios > 0)
                    cliente.CodVendedores = pedido.CodFuncionarios;
                else
                    cliente.CodVendedoresModified = false;

                // New clients get CodClientesAtividadeFiscal 1; an edit leaves the stored value
                // out of the update.
                if (!cliente.Edit)
                    cliente.CodClientesAtividadeFiscal = 1;
                else
                    cliente.CodClientesAtividadeFiscalModified = false;

                // The phone field may hold several numbers separated by ';'. Each becomes an
                // MV_Telefones of type 3 with Cod 0.
                if (!String.IsNullOrEmpty(pedido.Comprador.EnderecoDefault.Telefone))
                {
                    cliente.Telefones = new List<MV_Telefones>();

                    List<string> telefones = pedido.Comprador.EnderecoDefault.Telefone.Split(';').ToList();

                    foreach (var tel in telefones)
                    {
                        if (cliente.Edit)
                        {
                            // On edit, queries this client's phones in TAB_Telefones for each
                            // number and compares digits only, in memory after AsEnumerable. For
                            // example, "(11) 9999-0000" equals a stored "11 99990000", and that
                            // number is skipped.
                            bool telefoneJaCadastrado = db.TAB_Telefones
                                .AsNoTracking()
                                .Where(x => x.CodCadastro == codClientes && x.Tabela.Equals("TAB_Clientes"))
                                .AsEnumerable()
                                .Any(t => t.Descricao.SomenteNumeros().Equals(tel.SomenteNumeros()));

                            if (telefoneJaCadastrado)
                                continue;
                        }

                        cliente.Telefones.Add(new MV_Telefones
                        {
                            Cod = 0,
                            CodTelefonesTipos = 3, // Padrão cadastro em e-commerce
                            Telefone = tel,
                            Editar = false
                        });
                    }
                }
                else
                {
                    // When an existing client arrives without phones, the mandatory-phone check
                    // passed to GravarCliente is turned off on the pedido itself.
                    if (cliente.Edit)
                        pedido.VerificarConfiguracaoTelefoneObrigatorio = false;
                }

                // Email existence is not validated for these clients, and the listed fields, which
                // the order does not carry, are all marked not modified.
                cliente.ValidarExistenciaEmail = false;
                cliente.FornecedorModified = false;
                cliente.FuncionarioModified = false;
                cliente.TransportadorModified = false;
                cliente.InscricaoEstadualModified = false;
                cliente.InscricaoMunicipalModified = false;
                cliente.NomeFantasiaModified = false;
                cliente.OptantePeloSimplesModified = false;
                cliente.ContribuinteICMSModified = false;
                cliente.SexoModified = false;
                cliente.LatitudeModified = false;
                cliente.LongitudeModified = false;
                cliente.RGModified = false;
                cliente.EstadoCivilModified = false;
                cliente.CodAtividadesModified = false;

                // The result of GravarCliente.Gravar is returned as the saved TAB_Clientes.
                return new GravarCliente(db).Gravar(cliente, true, pedido.VerificarConfiguracaoTelefoneObrigatorio, pedido.CpfConsumidorFinal, true);
            }
            catch (RegraDeNegocioException ex)
            {
                // The new exception carries only the message and inner exception of ex, not ex
                // itself. Exceptions of any other type pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
            finally
            {
                // Runs on success and on failure, including the city-not-found exceptions.
                TabelasEmUso.Liberar(ref db, 0);
            }
        }

        /// <summary>
        /// Uppercases buyer name, email, and the main street, complement, district, state and
        /// reference point, with null checks only on complement and reference point. For billing,
        /// it uppercases only street, complement and district, and only when a billing address
        /// exists. Numbers, CEPs and city names are not changed here.
        /// </summary>
        private void ConverteMaiusculas(Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido)
        {
            pedido.Comprador.Nome = pedido.Comprador.Nome.ToUpper();
            pedido.Comprador.EnderecoDefault.Logradouro = pedido.Comprador.EnderecoDefault.Logradouro.ToUpper();
            pedido.Comprador.EnderecoDefault.Complemento = pedido.Comprador.EnderecoDefault.Complemento?.ToUpper();
            pedido.Comprador.EnderecoDefault.Bairro = pedido.Comprador.EnderecoDefault.Bairro.ToUpper();
            pedido.Comprador.EnderecoDefault.Estado = pedido.Comprador.EnderecoDefault.Estado.ToUpper();
            pedido.Comprador.EnderecoDefault.PontoReferencia = pedido.Comprador.EnderecoDefault.PontoReferencia?.ToUpper();
            pedido.Comprador.Email = pedido.Comprador.Email.ToUpper();

            if (pedido.Comprador.EnderecoPagamento != null)
            {
                pedido.Comprador.EnderecoPagamento.Logradouro = pedido.Comprador.EnderecoPagamento.Logradouro?.ToUpper();
                pedido.Comprador.EnderecoPagamento.Complemento = pedido.Comprador.EnderecoPagamento.Complemento?.ToUpper();
                pedido.Comprador.EnderecoPagamento.Bairro = pedido.Comprador.EnderecoPagamento.Bairro?.ToUpper();
            }
        }
    }
}
