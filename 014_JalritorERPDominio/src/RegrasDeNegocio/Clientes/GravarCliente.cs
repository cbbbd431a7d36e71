/*
 * Saves customer records with their phones and e-mails through one Entity Framework context, and
 * also locks, unlocks or updates the digital certificate of an existing customer. The class keeps
 * a single DataBaseEntities plus two repositories bound to it, and passes that same context to
 * GravarTelefone and GravarEmail, so one SaveChanges commits the customer and its children
 * together. In normal mode Gravar reserves four tables before doing any work and releases them in
 * its finally block. After asImportador it skips that reservation, takes starting codes from the
 * importer parameters instead of the repositories, and writes the last used phone code back to
 * them.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Email;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ResponsavelTecnico.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes
{
    public class GravarCliente
    {
        #region Propriedades Privadas
        /// <summary>
        /// Context shared by every read and write in this class; the constructor creates a new one
        /// when the caller passes null.
        /// </summary>
        private DataBaseEntities db;

        /// <summary>
        /// Used only to compute the next customer code, on the same context as the writes.
        /// </summary>
        RepositorioEF<TAB_Clientes> _repositorioCliente;
        RepositorioEF<TAB_Telefones> _repositorioTelefone;
        /// <summary>
        /// Set only by asImportador and null until then, so the importer branches of
        /// PegaProximoCodigoCliente and PegaProximoCodigoTelefone need asImportador to have been
        /// called first.
        /// </summary>
        MV_ParametrosImportador _gravarImportador { get; set; }

        /// <summary>
        /// When true, Gravar skips table reservation, audit signing and repository code lookups,
        /// and takes its codes from _gravarImportador.
        /// </summary>
        private bool _importador = false;
        #endregion Propriedades Privadas

        #region Construtor
        public GravarCliente(DataBaseEntities db)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;

            // Both repositories get this.db as Context, so code lookups see the same connection
            // and tracked entities as the saves.
            _repositorioCliente = new RepositorioEF<TAB_Clientes>() { Context = this.db };
            _repositorioTelefone = new RepositorioEF<TAB_Telefones>() { Context = this.db };
        }
        #endregion Construtor

        /// <summary>
        /// Fluent switch into importer mode: it hands this instance to the parameters'
        /// asGravarCliente, keeps the object that returns, and sets the flag. Call it before Gravar
        /// so the first code lookup already reads the importer values.
        /// </summary>
        public GravarCliente asImportador(MV_ParametrosImportador gravarImportador)
        {
            _gravarImportador = gravarImportador.asGravarCliente(this);
            _importador = true;
            return this;
        }

        /// <summary>
        /// Método que realiza a gravação de um cliente e seus respectivos telefones no banco de dados.
        /// Caso a propriedade Edit do objeto cliente seja marcada como true, gera alteração em todas as informações daquele cliente.
        /// </summary>
        /// <param name="cliente">Classe do cliente que tem as informações necessárias para o cadastro</param>
        /// <param name="persisteEntidade">indica se a entidade deve ser persistida no banco de dados (realiza o SaveChanges)</param>
        /// <param name="cpfConsumidorFinal">indica se o CPF é obrigatório no cadastro de cliente (tela de Ponto de Venda / Nota Fiscal Consumidor)"</param>
        public TAB_Clientes Gravar(MV_Clientes cliente, bool persisteEntidade, bool verificarConfiguracaoTelefoneObrigatorio = true, bool cpfConsumidorFinal = false, bool adicionaObjetoNaEntidade = true)
        {
            // The catch rewraps RegraDeNegocioException with the same message and the original as
            // inner exception; other exceptions pass through unchanged, and the finally block runs
            // in either case.
            try 
            {
                TAB_Clientes tabClientes = new TAB_Clientes();
                List<TAB_Telefones> telefones = new List<TAB_Telefones>();
                List<TAB_ClientesEmail> emails = new List<TAB_ClientesEmail>();

                // The reservation happens before any next code is read, and LiberaTabelas in the
                // finally block undoes it even when validation or saving throws.
                if (!_importador)
                    ReservaTabelas();

                #region Preenchimento do Objeto
                // New records are validated as Autenticar; only the edit branch switches to
                // Alterar.
                var tipoValidacao = TipoDeValidacao.Autenticar;
                // Three cases: Edit loads the stored row by Cod, a nonzero Cod without Edit
                // inserts a new row under that exact code, and Cod 0 inserts under the next
                // available code.
                if (cliente.Edit)
                {
                    //Carregando o objeto da consulta para alterar suas informações
                    tabClientes = db.TAB_Clientes.Find(cliente.Cod);

                    if (tabClientes == null)
                        throw new RegraDeNegocioException("Cliente não foi encontrado, não foi possível realizar a atualização. Pesquise o cliente novamente.");

                    tipoValidacao = TipoDeValidacao.Alterar;
                }
                else if (cliente.Cod != 0)
                {
                    tabClientes.Cod = cliente.Cod;
                }
                else
                {
                    // In importer mode this returns UltimoCodigoCliente from the parameters as it
                    // stands, with no increment here.
                    tabClientes.Cod = PegaProximoCodigoCliente(!_importador);
                }

                tabClientes.Descricao = cliente.Descricao;
                tabClientes.TipoPessoa = cliente.TipoPessoa;
                // The single CpfCnpj value goes to CNPJ when TipoPessoa is true and to CPF when it
                // is false, and the other column is set to null; if TipoPessoa is neither, both
                // end up null.
                tabClientes.CNPJ = cliente.TipoPessoa == true ? cliente.CpfCnpj : null;
                tabClientes.CPF = cliente.TipoPessoa == false ? cliente.CpfCnpj : null;
                tabClientes.Endereco = cliente.Endereco;
                tabClientes.EnderecoNumero = cliente.EnderecoNumero;
                tabClientes.Bairro = cliente.Bairro;
                tabClientes.CodCidades = cliente.CodCidades;
                tabClientes.CEP = cliente.CEP;
                tabClientes.NomeFantasia = cliente.NomeFantasia;
                tabClientes.Cliente = cliente.Cliente;
                tabClientes.Fornecedor = cliente.Fornecedor;
                tabClientes.Funcionario = cliente.Funcionario;
                tabClientes.Transportador = cliente.Transportador;
                tabClientes.InscricaoEstadual = cliente.InscricaoEstadual;
                tabClientes.InscricaoMunicipal = cliente.InscricaoMunicipal;
                tabClientes.EnderecoComplemento = cliente.EnderecoComplemento;
                tabClientes.PontoReferencia = cliente.PontoReferencia;

                //Preenchidas na tela como Default quando o usuário não marca nenhuma opção, porém não usa os mesmos campos.
                tabClientes.OptantePeloSimples = cliente.OptantePeloSimples;
                // The enum value is boxed to object before ConversorHelper.Byte turns it into the
                // stored byte.
                tabClientes.ContribuinteICMS = ConversorHelper.Byte((object)cliente.ContribuinteICMS);
                tabClientes.CodClientesAtividadeFiscal = cliente.CodClientesAtividadeFiscal;

                // Masculino maps to 0, Feminino to 1, and any other value to 2.
                tabClientes.Sexo = cliente.Sexo == Sexo.Masculino ? ConversorHelper.Byte(0m) : (cliente.Sexo == Sexo.Feminino ? ConversorHelper.Byte(1m) : ConversorHelper.Byte(2m));
                tabClientes.Ativo = cliente.Ativo;
                // Bloqueado is overwritten only when the caller supplies a value, so on an edit a
                // missing value keeps what was loaded from the database.
                if (cliente.Bloqueado.HasValue)
                    tabClientes.Bloqueado = ConversorHelper.Byte(cliente.Bloqueado.Value);
                tabClientes.UtilizarEnderecoPrincipalCobranca = cliente.UtilizarEnderecoPrincipalCobranca;
                tabClientes.DataNascimento = cliente.DataNascimento;
                tabClientes.CodVendedores = cliente.CodVendedores;
                tabClientes.EnderecoPagamento = cliente.EnderecoPagamento;
                tabClientes.EnderecoNumeroPagamento = cliente.EnderecoNumeroPagamento;
                tabClientes.EnderecoComplementoPagamento = cliente.EnderecoComplementoPagamento;
                tabClientes.BairroPagamento = cliente.BairroPagamento;
                tabClientes.CEPPagamento = cliente.CEPPagamento;
                tabClientes.CodCidadesPagamento = cliente.CodCidadesPagamento;
                tabClientes.Latitude = cliente.Latitude;
                tabClientes.Longitude = cliente.Longitude;
                tabClientes.RG = cliente.RG;
                tabClientes.EstadoCivil = cliente.EstadoCivil;
                tabClientes.CodAtividades = cliente.CodAtividades;
                tabClientes.CodEcommerceUltimaAlteracao = cliente.CodEcommerce;

                #region Telefones
                //Adicionando telefones à entidade do cliente
                if (cliente.Telefones != null && cliente.Telefones.Count > 0)
                {
                    // The starting code is read once, and the counter advances for every phone,
                    // including phones that already have a Cod. Example: a start of 50 with phones
                    // whose Cod values are 0, 12 and 0 gives the new phones 50 and 52, leaves 51
                    // unused, and ends with the counter at 53.
                    int codTelefone = PegaProximoCodigoTelefone(!_importador);

                    foreach (var tel in cliente.Telefones)
                    {
                        if (tel.Cod == 0)
                        {
                            tel.Cod = codTelefone;
                            tel.CodCliente = tabClientes.Cod;
                            tel.Editar = false;
                            // Linking the navigation property lets the new phone be inserted
                            // together with the customer when the shared context is saved.
                            tel.TAB_Clientes = tabClientes;
                        }
                        else
                        {
                            //Caso o telefone exista e foi editado, trata a propriedade como Editar = true
                            tel.Editar = true;
                        }
                        // The counter is advanced before the phone is handed to GravarTelefone
                        // with false, so the phone is not saved there. In importer mode
                        // UltimoCodigoTelefone becomes the counter minus one after each phone; in
                        // the 50, 12, 0 example it ends at 52.
                        codTelefone++;

                        //Gravando cada telefone
                        telefones.Add(new GravarTelefone(db).Gravar(tel,false));

                        //Atualizando o próximo código à ser utilizado na tabela de telefones para o cliente
                        if(_importador)
                            _gravarImportador.UltimoCodigoTelefone = (codTelefone - 1);
                    }
                }
                #endregion Telefones

                #region EMails

                //Adicionando email ao cliente
                if (!string.IsNullOrEmpty(cliente.Email))
                {
                    // Commas are turned into semicolons so either separator splits the string.
                    // RetornaListaEmails then builds entries of type Geral tied to this customer's
                    // code, which on a new record is the code chosen above.
                    GravarEmail gravarEmail = new GravarEmail(db);
                    ConsultarEmail consultarEmail = new ConsultarEmail(db);
                    var listaEmailSegregado =  consultarEmail.RetornaListaEmails(cliente.Email.Replace(",", ";"), TipoEmail.Geral, tabClientes.Cod);
                                        
                    foreach (Email.Entidades.MV_Email email in listaEmailSegregado)
                    {
                        // Blank entries are skipped. In a normal edit an address is written only
                        // when no row with the same customer, address and type exists yet, which
                        // keeps repeated saves from duplicating it. Otherwise every entry is
                        // written.
                        if (email.Email == "")
                        {
                            continue;
                        }
                        else if(cliente.Edit == true && !_importador)
                        {
                            //Se o email ja existe apenas continua o processo de save (que ira persistir o email do usuario)
                            if (db.TAB_ClientesEmail.Select(x => x).Where(x => x.CodClientes == tabClientes.Cod && x.Email == email.Email && x.Tipo == email.TipoEmail).Count() == 0)
                                gravarEmail.Gravar(email, false, false);
                        }
                        else
                        {
                            // On a new customer outside importer mode, the e-mail is linked
                            // through the navigation property so it is inserted with the customer.
                            if (!_importador)
                                email.TAB_Clientes = tabClientes;

                            // The third argument receives the importer flag, unlike the edit
                            // branch and the Emails list, which both pass false.
                            gravarEmail.Gravar(email, false,  _importador);
                        }
                    }                    
                }

                //Adicionando email ao cliente
                if (cliente.Emails != null && cliente.Emails.Count > 0)
                {
                    // Blank addresses are skipped. Entries with Cod 0 are treated as new and tied
                    // to this customer, others are flagged as edits, and none of them are saved
                    // here because Gravar gets false.
                    foreach (var email in cliente.Emails)
                    {
                        if (string.IsNullOrEmpty(email.Email))
                            continue;

                        if (email.Cod == 0)
                        {
                            email.CodClientes = tabClientes.Cod;
                            email.Edit = false;
                            email.TAB_Clientes = tabClientes;
                        }
                        else
                        {
                            email.Edit = true;
                        }

                        emails.Add(new GravarEmail(db).Gravar(email, false,false));
                    }
                }                

                #endregion

                // Validation runs after phones and e-mails have been handed to their writers but
                // before the customer is added or its columns are flagged. A
                // RegraDeNegocioException thrown here reaches the catch below.
                tabClientes.Validar(tipoValidacao, db, false, verificarConfiguracaoTelefoneObrigatorio, cpfConsumidorFinal, cliente.ValidarExistenciaEmail, _importador);

                //Caso esteja alterando o cliente, realiza as devidas alterações
                if (cliente.Edit)
                {
                    // The first eleven properties are always flagged modified, so those columns
                    // are part of the update even when their values did not change. Tipo,
                    // DataUltimaAlteracao and CodUsuariosUltimaAlteracao are not assigned in this
                    // method. Every flag after these follows the caller's matching *Modified
                    // property.
                    db.Entry(tabClientes).Property(x => x.Descricao).IsModified = true;
                    db.Entry(tabClientes).Property(x => x.Tipo).IsModified = true;
                    db.Entry(tabClientes).Property(x => x.CNPJ).IsModified = true;
                    db.Entry(tabClientes).Property(x => x.CPF).IsModified = true;
                    db.Entry(tabClientes).Property(x => x.Endereco).IsModified = true;
                    db.Entry(tabClientes).Property(x => x.EnderecoNumero).IsModified = true;
                    db.Entry(tabClientes).Property(x => x.Bairro).IsModified = true;
                    db.Entry(tabClientes).Property(x => x.CodCidades).IsModified = true;
                    db.Entry(tabClientes).Property(x => x.CEP).IsModified = true;
                    db.Entry(tabClientes).Property(x => x.DataUltimaAlteracao).IsModified = true;
                    db.Entry(tabClientes).Property(x => x.CodUsuariosUltimaAlteracao).IsModified = true;
                    db.Entry(tabClientes).Property(x => x.NomeFantasia).IsModified = cliente.NomeFantasiaModified;
                    db.Entry(tabClientes).Property(x => x.Cliente).IsModified = cliente.ClienteModified;
                    db.Entry(tabClientes).Property(x => x.Fornecedor).IsModified = cliente.FornecedorModified;
                    db.Entry(tabClientes).Property(x => x.Funcionario).IsModified = cliente.FuncionarioModified;
                    db.Entry(tabClientes).Property(x => x.Transportador).IsModified = cliente.TransportadorModified;
                    db.Entry(tabClientes).Property(x => x.InscricaoEstadual).IsModified = cliente.InscricaoEstadualModified;
                    db.Entry(tabClientes).Property(x => x.InscricaoMunicipal).IsModified = cliente.InscricaoMunicipalModified;
                    db.Entry(tabClientes).Property(x => x.EnderecoComplemento).IsModified = cliente.EnderecoComplementoModified;
                    db.Entry(tabClientes).Property(x => x.PontoReferencia).IsModified = cliente.PontoReferenciaModified;
                    db.Entry(tabClientes).Property(x => x.OptantePeloSimples).IsModified = cliente.OptantePeloSimplesModified;
                    db.Entry(tabClientes).Property(x => x.ContribuinteICMS).IsModified = cliente.ContribuinteICMSModified;
                    db.Entry(tabClientes).Property(x => x.CodClientesAtividadeFiscal).IsModified = cliente.CodClientesAtividadeFiscalModified;
                    db.Entry(tabClientes).Property(x => x.Sexo).IsModified = cliente.SexoModified;
                    db.Entry(tabClientes).Property(x => x.Ativo).IsModified = cliente.AtivoModified;
                    db.Entry(tabClientes).Property(x => x.Bloqueado).IsModified = cliente.BloqueadoModified;
                    db.Entry(tabClientes).Property(x => x.UtilizarEnderecoPrincipalCobranca).IsModified = cliente.UtilizarEnderecoPrincipalCobrancaModified;
                    db.Entry(tabClientes).Property(x => x.DataNascimento).IsModified = cliente.DataNascimentoModified;
                    db.Entry(tabClientes).Property(x => x.CodVendedores).IsModified = cliente.CodVendedoresModified;
                    db.Entry(tabClientes).Property(x => x.EnderecoPagamento).IsModified = cliente.EnderecoPagamentoModified;
                    db.Entry(tabClientes).Property(x => x.EnderecoNumeroPagamento).IsModified = cliente.EnderecoNumeroPagamentoModified;
                    db.Entry(tabClientes).Property(x => x.EnderecoComplementoPagamento).IsModified = cliente.EnderecoComplementoPagamentoModified;
                    db.Entry(tabClientes).Property(x => x.BairroPagamento).IsModified = cliente.BairroPagamentoModified;
                    db.Entry(tabClientes).Property(x => x.CEPPagamento).IsModified = cliente.CEPPagamentoModified;
                    db.Entry(tabClientes).Property(x => x.CodCidadesPagamento).IsModified = cliente.CodCidadesPagamentoModified;
                    db.Entry(tabClientes).Property(x => x.Latitude).IsModified = cliente.LatitudeModified;
                    db.Entry(tabClientes).Property(x => x.Longitude).IsModified = cliente.LongitudeModified;
                    db.Entry(tabClientes).Property(x => x.RG).IsModified = cliente.RGModified;
                    db.Entry(tabClientes).Property(x => x.EstadoCivil).IsModified = cliente.EstadoCivilModified;
                    db.Entry(tabClientes).Property(x => x.CodAtividades).IsModified = cliente.CodAtividadesModified;
                    db.Entry(tabClientes).Property(x => x.CodEcommerceUltimaAlteracao).IsModified = cliente.CodEcommerceModified;
                }
                else
                {
                    // When adicionaObjetoNaEntidade is false, this call does not add the new
                    // entity to TAB_Clientes.
                    if (adicionaObjetoNaEntidade)
                    {
                        db.TAB_Clientes.Add(tabClientes);
                    }
                    
                }
                #endregion

                // With persisteEntidade false nothing is committed here; a later SaveChanges on
                // the same context commits the customer, its phones and its e-mails at once.
                if (persisteEntidade)
                    db.SaveChanges();

                // Outside importer mode the record is signed after the optional save, and this
                // happens even when persisteEntidade is false.
                if (!_importador)
                    new IndicarAlteracao(db).AssinarRegistroPaf(tabClientes.Cod, "TAB_Clientes", true);

                return tabClientes;
            }
            catch (RegraDeNegocioException msg)
            {
                throw new RegraDeNegocioException(msg.Message, msg);
            }
            finally
            {
                // Matches the ReservaTabelas call at the start, so tables are released only when
                // they were reserved.
                if (!_importador)
                    LiberaTabelas();
            }
        }

        /// <summary>
        /// Copies only the certificate bytes from the argument. When excluirCertificado is set it
        /// clears the certificate and its password and turns automatic signing off. Marking the
        /// whole entity Modified writes every column, and the save happens at once, with no table
        /// reservation.
        /// </summary>
        public TAB_Clientes GravarCertificadoDigital(MV_CertificadoDigital mvCertificadoDigital, bool excluirCertificado, int codCliente)
        {
            try
            {
                // A missing customer raises a business error, which the catch below rewraps.
                TAB_Clientes cliente = db.TAB_Clientes.Find(codCliente);
                if (cliente == null)
                    throw new RegraDeNegocioException("Cliente não encontrado para carregar o certificado.");

                cliente.CertificadoDigital = mvCertificadoDigital.CertificadoDigital;
                if (excluirCertificado)
                {
                    cliente.CertificadoDigital = null;
                    cliente.SenhaCertificadoDigital = string.Empty;
                    cliente.AssinarDigitalmenteQuandoEmiteDocumento = false;
                }
                db.Entry(cliente).State = System.Data.Entity.EntityState.Modified;
                db.SaveChanges();
                return cliente;
            }
            catch (RegraDeNegocioException msg)
            {
                throw new RegraDeNegocioException(msg.Message, msg);
            }
        }

        public void DesbloquearCliente(int codCliente)
        {
            try
            {
                // Clears the lock flag and its date and saves at once, without reserving tables.
                TAB_Clientes cliente = db.TAB_Clientes.Find(codCliente);
                if (cliente == null)
                    throw new RegraDeNegocioException("Cliente não encontrado para realizar alteração de status.");

                cliente.Bloqueado = ConversorHelper.Byte(false);
                cliente.DataBloqueio = null;
                db.SaveChanges();
            }
            catch (RegraDeNegocioException msg)
            {
                throw new RegraDeNegocioException(msg.Message, msg);
            }
        }

        public void BloquearCliente(int codCliente)
        {
            try
            {
                // Sets the lock flag and stamps DataBloqueio with local time before saving at
                // once.
                TAB_Clientes cliente = db.TAB_Clientes.Find(codCliente);
                if (cliente == null)
                    throw new RegraDeNegocioException("Cliente não encontrado para realizar alteração de status.");

                cliente.Bloqueado = ConversorHelper.Byte(true);
                cliente.DataBloqueio = System.DateTime.Now;
                db.SaveChanges();
            }
            catch (RegraDeNegocioException msg)
            {
                throw new RegraDeNegocioException(msg.Message, msg);
            }
        }

        /// <summary>
        /// Pega o próximo código institucional do cliente.
        /// </summary>
        /// <returns>The next code cliente.</returns>
        public int PegaProximoCodigoCliente(bool getRepository)
        {
            // True asks the repository for the next Cod; false returns the importer's
            // UltimoCodigoCliente unchanged.
            if (getRepository)
                return _repositorioCliente.GetNext(x => x.Cod, null, true);
            else
                return (_gravarImportador.UltimoCodigoCliente);
        }

        public int PegaProximoCodigoTelefone(bool getRepository)
        {
            // Same pattern for phones, except the third GetNext argument is false here where the
            // customer lookup passes true.
            if (getRepository)
                return _repositorioTelefone.GetNext(x => x.Cod, null, false);
            else
                return (_gravarImportador.UltimoCodigoTelefone);
        }

        public void ReservaTabelas()
        {
            // These are the four tables Gravar writes to, directly or through the phone and e-mail
            // writers.
            List<string> listTabelas = new List<string>()
            {
                "TAB_Clientes", 
                "TAB_Telefones", 
                "TAB_ClientesEmail", 
                "TAB_ClientesLimiteCreditoHistorico"
            };
            // Gravar calls this only outside importer mode, and it must be paired with
            // LiberaTabelas, which Gravar's finally block does.
            TabelasEmUso.Reservar(ref db, listTabelas, 0, 300);
        }

        public void LiberaTabelas()
        {
            // Releases the tables reserved by ReservaTabelas, passing the same 0 as the second
            // argument.
            TabelasEmUso.Liberar(ref db, 0);
        }
    }
}
