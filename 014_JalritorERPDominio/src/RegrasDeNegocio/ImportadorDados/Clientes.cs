/*
 * Imports client records from a semicolon-separated spreadsheet file in the per-user temp folder
 * into TAB_Clientes and reports progress, per-row errors and the final result through ProgressBar
 * under the caller's session guid. ImportarArquivo opens the context through CarregarVariaveis and
 * counts the file's lines. It loads existing clients and cities once, and can first delete all
 * clients. It then maps each row onto one reused MV_Clientes, checks it with
 * ValidarClientesImportador and writes it through GravarCliente, adding new clients to the context
 * in batches. The db and _parametrosImportador fields are shared by all these methods, so
 * CarregarVariaveis must run before any of them.
 */
using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados;
using System.Data.Entity;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.Util.UI;
using System.Text;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.Entidades;
using MV_Clientes = Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades.MV_Clientes;
using MV_Telefones = Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades.MV_Telefones;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades;
using System.IO;
using System.Web;
using Jalritor.Util;
using Evvavex.Util;
using Evvavex.Cryptography;
using Evvavex.Serialization;
using int16 = System.Int16;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados
{
    /// <summary>
    /// Holds one database context per import, so one instance handles one import at a time. A
    /// second ImportarArquivo call on the same instance replaces the context and the importer
    /// parameters.
    /// </summary>
    public class Clientes
    {
        //--//////////////////////////////////////////////////////////////////////////
        //-----------------------/ IMPORTAÇÃO DE CLIENTES
        //--//////////////////////////////////////////////////////////////////////////

        DataBaseEntities db;
        /// <summary>
        /// Collects the inconformities found by ValidarClientesImportador for the current row. A
        /// new instance is made at the start of each import and after each batch is written.
        /// </summary>
        MV_ParametrosImportador _parametrosImportador;

        /// <summary>
        /// Builds a fresh auditing context bound to the request, closing the connection of any
        /// previous one first.
        /// </summary>
        void CarregarVariaveis(HttpContext contexto)
        {
            if (db != null)
                db.Database.Connection.Close();

            db = new DataBaseEntities(true);
            db.Context = contexto;
            db.Auditoria = new ContextAuditoria(new Conn(true, true).StrSQLAutitoria);
            // Opening the connection explicitly keeps it open across the many SaveChanges and raw
            // SQL calls of an import, instead of letting Entity Framework open and close it per
            // operation.
            db.Database.Connection.Open();
        }

        /// <summary>
        /// Never throws to the caller; every outcome, including failure, is written to the progress
        /// status for guidSessao. The acao value decides which rows are inserted: ApagarImportar
        /// deletes all clients and then inserts every row, Importar inserts only codes not already
        /// stored, and AtualizarImportar updates known codes and inserts the rest.
        /// </summary>
        public void ImportarArquivo(string guidSessao, Acao acao, HttpContext contexto, Encoding encoding)
        {
            Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes.ProgressBar.StatusProgresso StatusProgresso = new Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes.ProgressBar.StatusProgresso();
            _parametrosImportador = new MV_ParametrosImportador();


            try
            {
                StreamReader reader = null;
                CarregarVariaveis(contexto);

                var ClienteGravar = new RegrasDeNegocio.Clientes.GravarCliente(db)
                    .asImportador(_parametrosImportador);


                // The file is expected at ~/Arquivos/Temp/Planilha_Clientes_<user code>.csv, so
                // each user has a single pending spreadsheet.
                var nomeArquivo = "Planilha_Clientes_" + db.SessionUser.Cod.ToString() + ".csv";
                var diretorioArquivo = contexto.Server.MapPath("~/Arquivos/Temp/" + nomeArquivo);

                try
                {
                    // Starts at -2, so the count is the number of physical lines minus two: a file
                    // of 102 lines gives 100. That total drives the percentage, the "x of y" text
                    // and the batch size.
                    int qtdLinha = -2;
                    int linhasParaLer = 0;

                    // This pass only counts lines and reads with Encoding.Default; the real read
                    // below uses the caller's encoding.
                    using (reader = new StreamReader(diretorioArquivo, Encoding.Default))
                    {
                        while (reader.ReadLine() != null)
                        {
                            qtdLinha++;
                        }
                    }

                    var tamanhoArquivo = ConversorHelper.Int(new FileInfo(diretorioArquivo).Length);
                    // For a 1,000,000-byte file this gives 250,000; for 4,000,000 bytes it gives
                    // the 512,000 cap.
                    var bufferPersonalizado = PegaTamanhoPersonalizadoBuffer(65536, 512000, tamanhoArquivo);

                    // The true flag lets a byte order mark in the file override the encoding the
                    // caller passed in.
                    using (reader = new StreamReader(diretorioArquivo, encoding, true))
                    {
                        Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades.MV_Clientes cliente = new Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades.MV_Clientes();
                        Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades.MV_CadastroCidadesImportador cidade = null;
                        string cnpjCpf, erro;
                        string linha = string.Empty;
                        string[] conteudo;
                        bool primeiraLinha = false;
                        List<TAB_Clientes> listaClientes = new List<TAB_Clientes>();
                        // Example: 20,000 counted lines give batches of 5,000, 100,000 give the
                        // 10,000 cap, and 8,000 give the 3,000 default.
                        int qtdLoteGravacao = PegaTamanhoPersonalizadoLote(3000, 10000, qtdLinha);

                        // Both lookups are loaded once, before any deletion, and searched in
                        // memory for every row. New clients are appended to clientesCadastrados as
                        // rows are processed, so later rows see earlier ones.
                        List<MV_CadastroClientesImportador> clientesCadastrados = RetornaClientes();
                        List<MV_CadastroCidadesImportador> cidades = RetornaCidades();

                        ClienteGravar.ReservaTabelas();

                        using (var ms = new MemoryStream())
                        {
                            // The whole file is copied into memory and read from there. A
                            // zero-byte file yields a buffer size of 0, which Stream.CopyTo
                            // rejects with an exception that the catch further down reports as an
                            // error.
                            reader.BaseStream.CopyTo(ms, bufferPersonalizado);
                            ms.Seek(0, SeekOrigin.Begin);

                            using (StreamReader sr = new StreamReader(ms, encoding, true, bufferPersonalizado))
                            {
                                while ((linha = sr.ReadLine()) != null)
                                {
                                    // Change detection stays off for the whole loop and is turned
                                    // back on in the finally block.
                                    db.Configuration.AutoDetectChangesEnabled = false;
                                    linha = linha.Replace("&nbsp", " ");

                                    if (string.IsNullOrWhiteSpace(linha))
                                        continue;

                                    conteudo = linha.Split(';');
                                    if (conteudo.Count() == 0)
                                        continue;

                                    // The first non-blank line, header or not, triggers a one-time
                                    // setup before any row is mapped. It loads every client code
                                    // and, under ApagarImportar, removes the dependent rows and
                                    // then the clients themselves, all in one SaveChanges.
                                    if (!primeiraLinha)
                                    {
                                        primeiraLinha = true;
                                        List<int> clientes = db.TAB_Clientes.Select(y => y.Cod).ToList();
                                        if (acao == Acao.ApagarImportar)
                                        {
                                            StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                            StatusProgresso.StatusAtual = "Excluindo os clientes cadastrados.";
                                            ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);

                                            // The phone table is shared with other entities, so
                                            // rows are matched both by client code and by the
                                            // table name TAB_Clientes.
                                            db.TAB_Telefones.RemoveRange(db.TAB_Telefones.Where(x => clientes.Contains(x.CodCadastro ?? 0) && x.Tabela.Equals("TAB_Clientes")));
                                            db.TAB_ClientesEmail.RemoveRange(db.TAB_ClientesEmail.Where(x => clientes.Contains(x.CodClientes)));
                                            db.TAB_ClientesLimiteCreditoHistorico.RemoveRange(db.TAB_ClientesLimiteCreditoHistorico.Where(x => clientes.Contains(x.CodClientes)));
                                            db.TAB_ClientesGrupoEconomico.RemoveRange(db.TAB_ClientesGrupoEconomico.Where(x => clientes.Contains(x.CodClientes)));

                                            db.TAB_Clientes.RemoveRange(db.TAB_Clientes.ToList());
                                        }
                                        db.SaveChanges();
                                    }

                                    try
                                    {

                                        // A line with fewer than two columns throws
                                        // IndexOutOfRangeException here. That exception is caught
                                        // below and logged with ElementAtOrDefault, which
                                        // tolerates short rows; the same happens for any row
                                        // missing a column up to index 24.
                                        if (string.IsNullOrEmpty(conteudo[1].Trim())) continue; //campos descrição sem preenchimento

                                        // A header row is recognised when columns 1 to 5 contain
                                        // these lower-case titles. It is skipped without counting
                                        // toward progress.
                                        if (conteudo[1].ToString().ToLower().Contains("descrição") &&
                                            conteudo[2].ToString().ToLower().Contains("nome fantasia") &&
                                            conteudo[3].ToString().ToLower().Contains("cpf") &&
                                            conteudo[4].ToString().ToLower().Contains("rg") &&
                                            conteudo[5].ToString().ToLower().Contains("inscrição estadual"))
                                        {
                                            continue;
                                        }

                                        linhasParaLer++;
                                        StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                        // The count is taken before a row can still be skipped or
                                        // rejected, so skipped rows advance the bar too. Example:
                                        // row 50 of 200 gives 25, and the value is held at 99
                                        // until the final update sets 100.
                                        StatusProgresso.Percentual = ConversorHelper.Int((ConversorHelper.Decimal(linhasParaLer) / (decimal)Math.Max(qtdLinha, 1)) * 100);
                                        StatusProgresso.Percentual = StatusProgresso.Percentual >= 100 ? 99 : StatusProgresso.Percentual;
                                        StatusProgresso.StatusAtual = string.Format("Importado cliente: {0} de {1} ", linhasParaLer, qtdLinha);
                                        ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);

                                        //Validações e alteração dos campos da planilha

                                        int codCidadeIBGE = 0;
                                        cidade = null;
                                        string cidadeDescricao = string.Empty;

                                        // The same MV_Clientes instance is filled for every row,
                                        // so each field assigned below overwrites the previous
                                        // row's value.
                                        cliente.Edit = false;
                                        cliente.Cod = ConversorHelper.Int(conteudo[0].Trim());

                                        if (acao == Acao.AtualizarImportar || acao == Acao.Importar)
                                        {
                                            cliente.Edit = true;
                                            // A code of 0 or one not in the preloaded list is
                                            // always inserted as new. A known code is updated
                                            // under AtualizarImportar and skipped under Importar.
                                            if (cliente.Cod == 0 || !clientesCadastrados.Any(x => x.Cod == cliente.Cod))
                                            {
                                                cliente.Edit = false;
                                            }
                                            else if (acao == Acao.Importar)
                                            {
                                                continue;
                                            }
                                        }

                                        cliente.CodVendedores = ConversorHelper.Int(conteudo[19].Trim());
                                        cliente.Descricao = conteudo[1].Trim();
                                        cliente.NomeFantasia = conteudo[2].Trim();

                                        // Only digits are kept. More than 11 digits means a legal
                                        // entity checked as a 14-digit CNPJ, for example
                                        // "12.345.678/0001-95" becomes "12345678000195". Shorter
                                        // input is first checked as an 11-digit CPF and, if that
                                        // fails, retried as a 14-digit CNPJ.
                                        cnpjCpf = TextoHelper.SomenteNumeros(conteudo[3].Trim());

                                        if (cnpjCpf.Length > 11)
                                        {
                                            cliente.TipoPessoa = true;
                                            cliente.CpfCnpj = cnpjCpf.PadLeft(14, '0');
                                            erro = ValidacoesHelper.ValidaCNPJ(cliente.CpfCnpj, false);
                                            if (!string.IsNullOrEmpty(erro))
                                                cliente.CpfCnpj = "00000000000191";
                                        }
                                        else
                                        {
                                            cliente.TipoPessoa = false;
                                            cliente.CpfCnpj = cnpjCpf.PadLeft(11, '0');
                                            erro = ValidacoesHelper.ValidaCPF(cliente.CpfCnpj, false);
                                            if (!string.IsNullOrEmpty(erro))
                                            {
                                                cliente.CpfCnpj = cnpjCpf.PadLeft(14, '0');
                                                erro = ValidacoesHelper.ValidaCNPJ(cliente.CpfCnpj, false);
                                                if (!string.IsNullOrEmpty(erro))
                                                {
                                                    // When the digits fail as both CPF and CNPJ,
                                                    // TipoPessoa stays false and this fixed CPF value is
                                                    // used; it too is cleared by the final UPDATE
                                                    // statements.
                                                    cliente.CpfCnpj = "00000000191";
                                                }
                                                else
                                                {
                                                    cliente.TipoPessoa = true;
                                                }
                                            }

                                            if (!cliente.TipoPessoa)
                                                cliente.RG = TextoHelper.SomenteNumeros(conteudo[4].Trim());
                                        }

                                        cliente.InscricaoEstadual = conteudo[5].Trim().Replace("'", "").Replace("/", "");
                                        cliente.InscricaoMunicipal = conteudo[6].Trim().Replace("'", "").Replace("/", "");
                                        cliente.DataNascimento = UtilImportador.ConversorHelper.DateNull(conteudo[7].Trim());
                                        cliente.Sexo = Sexo.Não_Informado;
                                        cliente.UtilizarEnderecoPrincipalCobranca = true;
                                        cliente.Endereco = conteudo[8].Trim();
                                        cliente.EnderecoNumero = conteudo[9].Trim();

                                        // An empty number is stored as "0" for the write. After
                                        // the loop the SQL UPDATE changes every "0" back to an
                                        // empty string.
                                        if (string.IsNullOrWhiteSpace(cliente.EnderecoNumero))
                                            cliente.EnderecoNumero = "0";

                                        cliente.EnderecoComplemento = conteudo[10].Trim();
                                        cliente.Bairro = conteudo[11].Trim();
                                        cliente.RG = TextoHelper.SomenteNumeros(conteudo[4].Trim());

                                        codCidadeIBGE = ConversorHelper.Int(conteudo[12].Trim());

                                        // The city is matched by IBGE code (column 12) first.
                                        // Cities stored without an IBGE code are mapped to 0 and
                                        // can never match this way.
                                        if (codCidadeIBGE > 0)
                                        {
                                            cidade = cidades
                                                .Where(cid => cid.CodIBGE == codCidadeIBGE)
                                                .FirstOrDefault();
                                        }

                                        if (cidade is null)
                                        {
                                            cidadeDescricao = conteudo[13].Trim();
                                            if (!string.IsNullOrEmpty(cidadeDescricao))
                                            {

                                                // The fallback match on column 13 uses exact,
                                                // case-sensitive equality with the stored
                                                // description.
                                                cidade = cidades
                                                    .Where(cid => cid.Descricao.Equals(cidadeDescricao))
                                                    .FirstOrDefault();
                                            }
                                        }

                                        // This exception is caught by the per-row handler, so only
                                        // this row is logged and skipped.
                                        if (cidade == null)
                                            throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("Cidade não encontrada para o cliente {0}! Verifique o nome ou o código da cidade na planilha.", cliente.Descricao));

                                        //-------RS - Valida regra Inscricao-estadual sempre 10 caracteres
                                        if (cidade.Estado.Equals("RS"))
                                        {
                                            // Example: an RS state registration of "12345" becomes
                                            // "0000012345"; an empty one is left empty.
                                            if (!string.IsNullOrEmpty(cliente.InscricaoEstadual))
                                                cliente.InscricaoEstadual = cliente.InscricaoEstadual.PadLeft(10, '0');
                                        }
                                        //-------RS - Valida regra Inscricao-estadual sempre 10 caracteres


                                        cliente.CodCidades = cidade.Cod;
                                        // Example: "1234-567" becomes "01234567".
                                        cliente.CEP = TextoHelper.SomenteNumeros(conteudo[14].Trim()).PadLeft(8, '0');
                                        cliente.PontoReferencia = conteudo[15].Trim();
                                        cliente.Email = conteudo[16].Trim();

                                        // An empty column 20 means active; otherwise
                                        // ConversorHelper.Bool decides.
                                        if (!string.IsNullOrEmpty(conteudo[20].Trim()))
                                            cliente.Ativo = ConversorHelper.Bool(conteudo[20].Trim());
                                        else
                                            cliente.Ativo = true;

                                        // When columns 21 to 23 are all zero the record becomes a
                                        // client only. Otherwise each flag follows its own column,
                                        // so "0;1;0" gives a supplier that is not a client.
                                        if (ConversorHelper.Int(conteudo[21]) == 0 && ConversorHelper.Int(conteudo[22]) == 0 && ConversorHelper.Int(conteudo[23]) == 0)
                                        {
                                            cliente.Cliente = true;
                                            cliente.Fornecedor = false;
                                            cliente.Transportador = false;
                                        }
                                        else
                                        {
                                            if (ConversorHelper.Int(conteudo[21]) == 0)
                                                cliente.Cliente = false;
                                            else
                                                cliente.Cliente = true;

                                            if (ConversorHelper.Int(conteudo[22]) == 0)
                                                cliente.Fornecedor = false;
                                            else
                                                cliente.Fornecedor = true;

                                            if (ConversorHelper.Int(conteudo[23]) == 0)
                                                cliente.Transportador = false;
                                            else cliente.Transportador = true;
                                        }

                                        cliente.CodClientesAtividadeFiscal = 1; //CONSUMIDOR (CASO NÃO SEJA PREENCHIDO CONSIDERAR 1 (Consumidor))
                                        // Only the value 1 in column 24 marks the record as an
                                        // ICMS taxpayer; empty or any other number leaves it
                                        // false.
                                        if (!string.IsNullOrWhiteSpace(conteudo[24]) && ConversorHelper.Int(conteudo[24]) == 1)
                                            cliente.ContribuinteICMS = true;
                                        else
                                            cliente.ContribuinteICMS = false;


                                        cliente.EstadoCivil = default(Jalritor.Util.EstadoCivil);

                                        // A new list per row keeps phones from one row out of the
                                        // next. Column 18 entries are stored with type code 7 and
                                        // column 17 entries with type code 3, each split on
                                        // commas.
                                        cliente.Telefones = new List<MV_Telefones>();

                                        if (!string.IsNullOrEmpty(conteudo[18].Trim()) || !string.IsNullOrEmpty(conteudo[17].Trim()))
                                        {
                                            if (!string.IsNullOrEmpty(conteudo[18].Trim()))
                                            {
                                                string[] celulares = conteudo[18].Trim().Split(',');
                                                foreach (string listaCelular in celulares)
                                                {
                                                    cliente.Telefones.Add(new MV_Telefones() { Cod = 0, CodTelefonesTipos = 7, Telefone = listaCelular.Trim(), Editar = false });
                                                }
                                            }

                                            if (!string.IsNullOrEmpty(conteudo[17].Trim()))
                                            {
                                                string[] residenciais = conteudo[17].Trim().Split(',');
                                                foreach (string listaResidencias in residenciais)
                                                {
                                                    cliente.Telefones.Add(new MV_Telefones() { Cod = 0, CodTelefonesTipos = 3, Telefone = listaResidencias.Trim(), Editar = false });
                                                }
                                            }
                                        }

                                        if (!cliente.Edit)
                                        {
                                            // A new client is registered before validation so that
                                            // later rows in the same file are checked against its
                                            // document.
                                            clientesCadastrados.Add(new MV_CadastroClientesImportador()
                                            {
                                                Cod = cliente.Cod,
                                                Documento = cliente.CpfCnpj
                                            });
                                        }

                                        // Validation only logs inconformities to the status; the
                                        // row is still written afterwards.
                                        ValidarClientesImportador(clientesCadastrados, cliente, ref StatusProgresso, linha);

                                        var clienteSalvar = ClienteGravar.Gravar(cliente, false, false, false, false);

                                        // Only new clients are gathered for batched insertion.
                                        if (!cliente.Edit)
                                            listaClientes.Add(clienteSalvar);


                                        // The list is cleared after every write, so this fires
                                        // each time exactly qtdLoteGravacao new clients have
                                        // accumulated.
                                        if (listaClientes.Count > 0 && listaClientes.Count % qtdLoteGravacao == 0)
                                        {
                                            List<TAB_Clientes> lastClientes = new List<TAB_Clientes>(listaClientes);

                                            try
                                            {
                                                db.TAB_Clientes.AddRange(lastClientes);
                                                db.SaveChanges();
                                            }
                                            finally
                                            {
                                                // The list is cleared even when SaveChanges fails,
                                                // so the clients of a failed batch are dropped. The
                                                // failure itself is logged by the per-row catch
                                                // below.
                                                listaClientes.Clear();
                                                _parametrosImportador = new MV_ParametrosImportador();
                                            }
                                        }
                                    }
                                    catch (RegraDeNegocioException reg)
                                    {
                                        StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                        // Business-rule messages have HTML tags stripped; other
                                        // exceptions are logged with their raw message.
                                        StatusProgresso.Log.AppendLine(string.Format("Cliente {0} - {1} [{2}] - [{3}] ", conteudo.ElementAtOrDefault(0), conteudo.ElementAtOrDefault(1), TextoHelper.RetirarTagHtml(reg.Message), linha));
                                        ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);
                                    }
                                    catch (Exception exc)
                                    {
                                        StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                        StatusProgresso.Log.AppendLine(string.Format("Cliente {0} - {1} [{2}] - [{3}] ", conteudo.ElementAtOrDefault(0), conteudo.ElementAtOrDefault(1), exc.Message, linha));
                                        ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);
                                    }
                                }
                            }
                        }

                        //'Acrecentar' para last saves
                        if (listaClientes.Any())
                        {
                            // Writes the final partial batch, which is smaller than
                            // qtdLoteGravacao.
                            db.TAB_Clientes.AddRange(listaClientes);
                            db.SaveChanges();
                        }

                        // Saves any TAB_Clientes entries still tracked as changed that were not
                        // written with the batches.
                        if (db.ChangeTracker.Entries<TAB_Clientes>().Where(x => x.State != EntityState.Unchanged).Any())
                        {
                            db.SaveChanges();
                        }

                        // These statements run over the whole table, so they also change rows this
                        // import did not touch that hold "0" or the fixed document values.
                        db.Database.ExecuteSqlCommand("Update TAB_Clientes Set EnderecoNumero = '', EnderecoNumeroPagamento = '' Where EnderecoNumero = '0'");
                        db.Database.ExecuteSqlCommand("Update TAB_Clientes Set CPF = '' Where CPF = '00000000191'");
                        db.Database.ExecuteSqlCommand("Update TAB_Clientes Set CNPJ = '' Where CNPJ = '00000000000191' ");
                    }

                    //-------------------------------FINAL DO CICLO---------------------//

                    StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    // The 100 percent completion is only reached when the whole read and the final
                    // SQL statements succeeded.
                    StatusProgresso.Mensagem = "Clientes importados com sucesso!";
                    StatusProgresso.Percentual = 100;
                    ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);
                }
                catch (RegraDeNegocioException reg)
                {
                    // Failures outside the per-row handlers, such as a missing file or a failing
                    // batch write at the end, reset the bar to 0 and show the error.
                    StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    StatusProgresso.Percentual = 0;
                    StatusProgresso.Mensagem = "Erro: " + TextoHelper.RetirarTagHtml(reg.Message);
                    StatusProgresso.StatusAtual = "";
                    ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);
                }
                catch (Exception exc)
                {
                    StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    StatusProgresso.Percentual = 0;
                    StatusProgresso.Mensagem = "Erro: " + exc.Message;
                    StatusProgresso.StatusAtual = "";
                    ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);
                }
                finally
                {
                    // The temp file is deleted only when a reader was created. When the file could
                    // not be opened it is left in place.
                    if (reader != null)
                    {
                        reader.Close();
                        reader.Dispose();
                        ArquivosHelper.DeletarArquivo("~/Arquivos/Temp/", nomeArquivo, contexto);
                    }

                    // Always paired with ReservaTabelas, whether or not the import failed. The
                    // reservation holds the import's transaction on the connection opened by
                    // CarregarVariaveis, so that connection is closed only once it is released.
                    ClienteGravar.LiberaTabelas();
                    db.Database.Connection.Close();
                    db.Configuration.AutoDetectChangesEnabled = true;
                }
            }
            catch (Exception ex)
            {
                // Catches failures before the inner try, such as in CarregarVariaveis or the
                // writer setup, and failures raised by the finally block. Reporting is itself
                // guarded, so this method never throws.
                try
                {
                    StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    StatusProgresso.Percentual = 0;
                    StatusProgresso.Mensagem = "Erro: " + ex.Message;
                    StatusProgresso.StatusAtual = "";
                    ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);
                }
                catch (Exception)
                {
                    //ignore
                }
            }

        }

        //--------------------------------------------/////

        int PegaTamanhoPersonalizadoBuffer(int tamanhoPadrao, int tamanhoMaximo, int tamanhoArquivo)
        {
            // Returns a quarter of the file size, capped at tamanhoMaximo, when that quarter is at
            // least tamanhoPadrao; otherwise it returns the file size itself. Example: 100,000
            // bytes gives 25,000 below 65,536, so 100,000 is returned.
            int tamanhoRetorno = tamanhoPadrao;

            if (tamanhoArquivo >= tamanhoPadrao && (tamanhoArquivo / 4) >= tamanhoPadrao)
            {
                int buffer = (tamanhoArquivo / 4);

                if (buffer > tamanhoMaximo)
                {
                    tamanhoRetorno = tamanhoMaximo;
                }
                else tamanhoRetorno = buffer;
            }
            else
            {
                tamanhoRetorno = tamanhoArquivo;
            }

            return tamanhoRetorno;
        }

        /// <summary>
        /// Returns a quarter of the line count, capped at quantidadeMaxLote, when that quarter
        /// reaches the default; otherwise it returns the default. A zero or negative count
        /// therefore gives the default.
        /// </summary>
        int PegaTamanhoPersonalizadoLote(int quantidadePadraoLote, int quantidadeMaxLote, int quantidadeTotalArquivo)
        {
            int quantidadeRetorno = quantidadePadraoLote;

            if ((quantidadeTotalArquivo / 4) >= quantidadePadraoLote)
            {
                int buffer = (quantidadeTotalArquivo / 4);

                if (buffer > quantidadeMaxLote)
                {
                    quantidadeRetorno = quantidadeMaxLote;
                }
                else quantidadeRetorno = buffer;
            }
            else
            {
                quantidadeRetorno = quantidadePadraoLote;
            }

            return quantidadeRetorno;
        }

        /// <summary>
        /// Retorna os clientes para serem usados na validação da importação.
        /// </summary>
        /// <returns></returns>
        List<MV_CadastroClientesImportador> RetornaClientes()
        {
            List<MV_CadastroClientesImportador> CadastroClientes = new List<MV_CadastroClientesImportador>();

            // Only addresses of type Geral are collected for the duplicate-email check.
            var emailsClientes = db.TAB_ClientesEmail
                .Where(x => x.Tipo == TipoEmail.Geral)
                .Select(x => new { x.Descricao, x.CodClientes });

            // The left join yields one entry per email row of a client, or a single entry when it
            // has none. Each entry carries the CNPJ or CPF according to TipoPessoa.
            CadastroClientes = (from cliente in db.TAB_Clientes.AsNoTracking()
                                from email in db.TAB_ClientesEmail.Where(x => x.CodClientes == cliente.Cod).DefaultIfEmpty() //LEFT JOIN
                                select new MV_CadastroClientesImportador()
                                {
                                    Cod = cliente.Cod,
                                    Documento = cliente.TipoPessoa == true ? cliente.CNPJ : cliente.CPF,
                                    emails = (from x in emailsClientes
                                              where x.CodClientes == cliente.Cod
                                              select x.Descricao).ToList()
                                }).ToList();

            return CadastroClientes;
        }

        /// <summary>
        /// Loads every city without tracking; a missing IBGE code becomes 0.
        /// </summary>
        List<MV_CadastroCidadesImportador> RetornaCidades()
        {
            var cidadesCadastradas = new List<MV_CadastroCidadesImportador>();
            cidadesCadastradas = (from cidade in db.TAB_Cidades.AsNoTracking()
                                  select new MV_CadastroCidadesImportador()
                                  {
                                      CodIBGE = cidade.CodCidadeIBGE ?? 0,
                                      Descricao = cidade.Descricao.ToString(),
                                      Estado = cidade.Estado,
                                      Cod = cidade.Cod
                                  }).ToList();

            return cidadesCadastradas;
        }

        /// <summary>
        /// Adds to the row's shared lookup entry as a side effect: new email addresses are appended
        /// to it so that later rows of the file see them. Found problems are written to status.Log
        /// and the inconformity list is emptied for the next row.
        /// </summary>
        void ValidarClientesImportador(List<MV_CadastroClientesImportador> clientesCadastrados, MV_Clientes cliente, ref ProgressBar.StatusProgresso status, string linha)
        {
            // The first entry with this code is used. New clients were registered before this
            // call, and a code of 0 matches the first entry with code 0.
            var cadastro = clientesCadastrados
                .Where(x => x.Cod == cliente.Cod)
                .FirstOrDefault();

            // The document check runs only when the general configuration does not allow duplicate
            // CNPJ or registration numbers. It ignores entries with the same code, so re-importing
            // a client does not flag itself.
            if (!ConversorHelper.Bool(db.ConfGeral.PermiteCadastrarCNPJIEDuplicados))
            {
                if (clientesCadastrados.Where(x => x.Documento == cliente.CpfCnpj && x.Cod != cliente.Cod).FirstOrDefault() != null)
                {
                    // A document ending in "191", which includes both fixed values used for
                    // invalid documents, is reported without its number.
                    _parametrosImportador._inconformidades.Add((cliente.TipoPessoa ? "CNPJ" : "CPF") + " Já cadastrado." + (cliente.CpfCnpj.EndsWith("191") ? string.Empty : " " + cliente.CpfCnpj));
                }
            }

            if (!string.IsNullOrWhiteSpace(cliente.Email))
            {
                //caso haja varios emails no mesmo campo. Caso não exista email, apenas pula essa validação.
                List<string> novoEmails = cliente.Email.Replace(';', ',').Split(',').ToList();
                List<string> novoEmailsLimpo = new List<string>(novoEmails);

                foreach (string novoEmail in novoEmailsLimpo)
                {
                    if ((cadastro.emails?.Contains(novoEmail) ?? false))
                    {
                        _parametrosImportador._inconformidades.Add("Email Já cadastrado. " + novoEmail);
                        novoEmails.Remove(novoEmail);
                    }
                }

                if (novoEmails.Count > 0)
                    cadastro.emails.AddRange(novoEmails);
            }

            // Each inconformity becomes its own log line in the same format the import loop uses
            // for row errors.
            if (_parametrosImportador._inconformidades.Count > 0)
            {
                foreach (var inconformidade in _parametrosImportador._inconformidades)
                {
                    status.Log.AppendLine(string.Format("Cliente {0} - {1} [{2}] - [{3}] ", cliente.Cod, cliente.Descricao, TextoHelper.RetirarTagHtml(inconformidade), linha));
                }

                _parametrosImportador._inconformidades.Clear();
            }
        }
        //--//////////////////////////////////////////////////////////////////////////
        //-----------------------/ FIM DA IMPORTAÇÃO DE CLIENTES
        //--//////////////////////////////////////////////////////////////////////////
    }
}
