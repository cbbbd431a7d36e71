/*
 * Imports client registration records from a semicolon-separated CSV that must already sit in the
 * temp folder under a name built from the session user's code, and reports progress and per-row
 * errors through ProgressBar, keyed by guidSessao. ImportarArquivo reads the file twice: once to
 * count lines, then again with the caller's encoding to process rows. Each row resolves the client
 * by code or CPF/CNPJ through RetornaCliente, then the city by IBGE code or by name, and validates
 * and saves one TAB_ClientesInscricoes per row. The shared db context is replaced by
 * CarregarVariaveis at several points, and the file is deleted at the end whatever the outcome.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados
{

public class ClientesInscricoes
{
  /// <summary>
  /// Shared context used by every query in this class; CarregarVariaveis swaps it for a new
  /// instance, so entities loaded earlier stop being tracked by the current one.
  /// </summary>
  DataBaseEntities db;

  /// <summary>
  /// Builds a fresh context bound to the HTTP context and to an audit connection. Calling it again
  /// discards any pending, untracked or failed changes from the previous context.
  /// </summary>
  void CarregarVariaveis(HttpContext contexto)
  {
    db             = new DataBaseEntities(true);
    db.Context     = contexto;
    db.Auditoria   = new ContextAuditoria(new Conn(true, true).StrSQLAutitoria);
  }

  /// <summary>
  /// Acao chooses the mode: ApagarImportar deletes existing registrations and inserts every row,
  /// AtualizarImportar updates matches and inserts the rest, and Importar inserts only rows with no
  /// existing match.
  /// </summary>
  public void ImportarArquivo( string         guidSessao,
                               Acao           acao,
                               HttpContext    contexto,
                               Encoding encoding )
  {
    ProgressBar.StatusProgresso statusPrgoresso = new ProgressBar.StatusProgresso();
    try
    {
      // Declared outside the inner try so the finally block can close it, even though both using
      // blocks already dispose it.
      StreamReader leitor = null;
      CarregarVariaveis(contexto);
      #region Monta o caminho do arquivo

      string nomeArquivo = "Planilha_ClientesInscricoes_" + db.SessionUser.Cod.ToString() + ".csv";
      string caminho     = contexto.Server.MapPath("~/Arquivos/Temp/" + nomeArquivo);

      #endregion Monta o caminho do arquivo

      try
      {
        #region Importação do arquivo

        RepositorioEF<TAB_ClientesInscricoes> boInscricoes = new RepositorioEF<TAB_ClientesInscricoes>();
        // Starts at -2 so the total excludes two lines. For example, a 102-line file gives 100,
        // and the progress percentage is measured against that.
        int nroLinhas = -2;
        int iLinha    =  0;

        // This first pass only counts lines, so it reads with Encoding.Default rather than the
        // caller's encoding.
        using (leitor = new StreamReader(caminho, System.Text.Encoding.Default))
        {
          while (leitor.ReadLine() != null)
            nroLinhas++;
        }
 
        using (leitor = new StreamReader(caminho, encoding))
        {
          #region Variaveis

          string                   inscricao;
          bool                     iniciou     = false;
          TAB_ClientesInscricoes   inscric     = new TAB_ClientesInscricoes();
          int                      codCliente  = 0;
          TAB_Clientes             cliente;
          TAB_Cidades              cidade;
          int                      codCidadeIBGE;
          string                   cidadeDescricao;
          TipoDeValidacao          tipoValidacao = 0;
          string                   descricao     = string.Empty;
          string                   CPF_CNPJ;
          string                   linha         = string.Empty;

          #endregion Variaveis

          while ((linha = leitor.ReadLine()) != null)
          {
            // Set again on every line because CarregarVariaveis may have replaced db; boInscricoes
            // is rebound too so GetNext works against the current context.
            db.Configuration.AutoDetectChangesEnabled = false;
            boInscricoes.Context = db;

            #region Ajustar o texto que veio do arquivo
            linha  = linha.Replace("&nbsp", " ");
            #endregion Ajustar o texto que veio do arquivo
            #region Quebra em colunas

            var colunas = linha.Split(new char[] { ';' });
            // Rows with fewer than 3 columns are skipped silently. Rows with 3 to 14 columns still
            // reach indexes up to 14, and the resulting index error is logged by the generic row
            // catch.
            if (colunas.Count() < 3)
              continue;
            #endregion Quebra em colunas

            // Deletion runs once, on the first row with enough columns, so a file without such a
            // row deletes nothing. It sits outside the row try, so a failure here aborts the whole
            // import through the outer catches.
            if (!iniciou)
            {
              iniciou = true;
              #region Excluir
              if (acao == Acao.ApagarImportar)
              {
                statusPrgoresso         = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                statusPrgoresso.StatusAtual = "Excluindo as inscrições cadastradas.";
                ProgressBar.AtualizaStatusProgresso(guidSessao, statusPrgoresso, contexto);

                // Areas that point to a registration are removed before the registrations, and
                // both removals are committed by a single SaveChanges.
                db.TAB_ClientesAreas.RemoveRange(db.TAB_ClientesAreas.Where(x => (x.CodClientesInscricoes ?? 0) > 0));
                db.TAB_ClientesInscricoes.RemoveRange(db.TAB_ClientesInscricoes.ToList());
                db.SaveChanges();
              }
              #endregion Excluir
            }

            try
            {
              #region Validações

              if (string.IsNullOrEmpty(colunas[2].Trim()))
                continue;

              // Skips the header row, recognised by its column titles in columns 2, 7 and 4.
              if (colunas[2].ToString().ToLower().Contains("inscrição estadual") && colunas[7].ToString().ToLower().Contains("bairro") && colunas[4].ToString().ToLower().Contains("endereço"))
                continue;

              #endregion Validações

              // Counts only rows that pass the checks above, so skipped rows make the final count
              // fall short of nroLinhas.
              iLinha++;
              #region Progressbar

              statusPrgoresso = ProgressBar.RetornaStatusProgresso(guidSessao,contexto);
              // Example: row 50 of 200 gives 25. Math.Max avoids dividing by zero or a negative
              // count when the file has fewer than three lines.
              statusPrgoresso.Percentual = ConversorHelper.Int(ConversorHelper.Decimal(iLinha) / Math.Max(nroLinhas, 1) * 100);
              // Caps at 99, so 100 appears only after the loop finishes.
              statusPrgoresso.Percentual = statusPrgoresso.Percentual >= 100 ? 99 : statusPrgoresso.Percentual;
              statusPrgoresso.StatusAtual = string.Format("Importando inscrições: {0} de {1} ", iLinha, nroLinhas);
              ProgressBar.AtualizaStatusProgresso(guidSessao,statusPrgoresso,contexto);

              #endregion Progressbar

              // Reset for each row so that a failure logs this row's data rather than values left
              // from the previous row; descricao stays empty until a client is found.
              inscric          = null;
            cidade           = null;
              cliente          = null;
              codCliente       = 0;
              descricao        = string.Empty;
              inscricao        = string.Empty;
              CPF_CNPJ         = "";
              tipoValidacao    = 0;
              codCidadeIBGE    = 0;
              cidadeDescricao  = string.Empty;

              // Column layout: 0 client code, 1 CPF/CNPJ, 2 registration, 3 description, 4 to 7
              // address parts, 8 IBGE city code, 9 city name, 10 CEP, 11 to 13 Funrural/CAEPF
              // data, 14 inactive flag. A client code of 0 switches to a lookup by document.
              codCliente = (colunas[0]).Trim().Int();
              CPF_CNPJ = (colunas[1]).Trim().SomenteNumeros();
              if (codCliente == 0)
              {
                // Up to 11 digits is tried as a CPF padded to 11. If the validator does not return
                // string.Empty, the number is padded to 14 and tried as a CNPJ. For example,
                // 1234567890 becomes 01234567890, then 00001234567890.
                if (CPF_CNPJ.Length < 12) // CPF
                {
                  CPF_CNPJ = CPF_CNPJ.PadLeft(11, '0');
                  if (Evvavex.Util.ValidacoesHelper.ValidaCPF(CPF_CNPJ, false) == string.Empty)
                    cliente = RetornaCliente(contexto, CPF_CNPJ);
                  else
                  {
                    CPF_CNPJ = CPF_CNPJ.PadLeft(14, '0');
                    if (Evvavex.Util.ValidacoesHelper.ValidaCNPJ(CPF_CNPJ, false) == string.Empty)
                      cliente = RetornaCliente(contexto, CPF_CNPJ);
                  }
                }
                else if (CPF_CNPJ.Length < 15) // CNPJ
                {
                  CPF_CNPJ = CPF_CNPJ.PadLeft(14, '0');
                  cliente = RetornaCliente(contexto, CPF_CNPJ);
                }
                else
                  throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("CPF/CNPJ inválido para a inscrição {0}.", colunas[2].Trim()));

                // Also reached when both the CPF and CNPJ checks fail, because cliente then stays
                // null.
                if (cliente == null)
                  throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("Cliente não encontrado para o CPF/CNPJ {0}.", CPF_CNPJ));
              }
              else
              {
                cliente = db.TAB_Clientes.Where(cli => cli.Cod == codCliente).FirstOrDefault();
                if (cliente == null)
                  throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("Cliente {0} não encontrado.", codCliente));
              }

              // The client's description is kept for the log messages written in the catch blocks.
              codCliente = cliente.Cod;
              descricao  = cliente.Descricao;

              inscric                    = new TAB_ClientesInscricoes();
              tipoValidacao              = 0;
              inscricao                  = colunas[2].Trim();
              // ApagarImportar skips this lookup because every registration has just been deleted.
              // In Importar mode, an existing match makes the row be skipped without any log
              // entry.
              if ( acao == Acao.AtualizarImportar || acao == Acao.Importar )
              {
                inscric=db.TAB_ClientesInscricoes.Where(insc => insc.CodClientes == codCliente && insc.Inscricao.Equals(inscricao)).FirstOrDefault();
                if (inscric == null)
                  inscric = new TAB_ClientesInscricoes();
                else
                {
              if ( acao == Acao.Importar )
            continue;
                  tipoValidacao = TipoDeValidacao.Editar;
                }
              }
              if (tipoValidacao == TipoDeValidacao.Incluir)
              {
                // A new key is taken from the repository bound to db. Because each row is saved
                // before the next one is read, the next call sees the previous insert.
                inscric.Cod = boInscricoes.GetNext(x => x.Cod);
              }

              // The IBGE code takes precedence. The exact name in column 9 is used only when the
              // code is 0 or matches no city.
              codCidadeIBGE = (colunas[8]).Trim().Int();
              if (codCidadeIBGE > 0) 
              {
                cidade = db.TAB_Cidades.Where(cid => cid.CodCidadeIBGE == codCidadeIBGE).FirstOrDefault();
              }
              if (cidade == null)
              {
                cidadeDescricao = (colunas[9]).Trim();
                if (!string.IsNullOrEmpty(cidadeDescricao))
                {
                  cidade = db.TAB_Cidades.Where(cid => cid.Descricao.Equals(cidadeDescricao)).FirstOrDefault();
                }
              }
              if (cidade == null)
                throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("Cidade não encontrada para a inscrição {0}! Verifique o nome ou o código da cidade na planilha.", inscricao));

              inscric.CodClientes              = codCliente;
              inscric.Inscricao                = inscricao;
              inscric.Bairro                   = colunas[7].Trim();
              inscric.Endereco                 = colunas[4].Trim();
              inscric.EnderecoNumero           = colunas[5].Trim();
              inscric.EnderecoComplemento      = colunas[6].Trim();
              inscric.CEP                      = colunas[10].Trim().SomenteNumeros();
              inscric.CodCidades               = cidade.Cod;
              inscric.Descricao                = colunas[3].Trim();
              inscric.TipoFunrural             = colunas[13].Trim().Byte();
              inscric.LiminarFunrural          = colunas[12].Trim();
              inscric.NumeroCAEPF              = colunas[11].Trim();
              inscric.Inativo                  = colunas[14].Trim().Bool();
              inscric.Validar(tipoValidacao,db);
              // A record whose tipoValidacao still holds its reset value is added only when that
              // value equals Incluir; otherwise the loaded entity is marked Modified.
              if ( tipoValidacao == TipoDeValidacao.Incluir)
                db.TAB_ClientesInscricoes.Add(inscric);
              else
                db.Entry(inscric).State = System.Data.Entity.EntityState.Modified;
              // Saving row by row means a later failing row does not undo rows already stored.
              db.SaveChanges();

              // Every 500 processed rows, the context is recreated so tracked entities do not pile
              // up.
              if (iLinha % 500 == 0)
                CarregarVariaveis(contexto);

            }
            catch (RegraDeNegocioException er)
            {
              // Business-rule errors are logged with the raw line and the import moves on, keeping
              // the same context.
              statusPrgoresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
              statusPrgoresso.Log.AppendLine(string.Format("Inscrição {0} - {1} {2} - [{3}] ", colunas[2], descricao, er.Message.RetirarTagHtml(), linha));
              ProgressBar.AtualizaStatusProgresso(guidSessao, statusPrgoresso, contexto);
            }
            catch (System.Exception er)
            {
              // Unexpected errors replace the context so that the failed row's pending changes are
              // not sent again by the next SaveChanges.
              CarregarVariaveis(contexto);
              statusPrgoresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
              statusPrgoresso.Log.AppendLine(string.Format("Inscrição {0} - {1} {2} - [{3}] ", colunas[2], descricao, er.Message, linha));
              ProgressBar.AtualizaStatusProgresso(guidSessao, statusPrgoresso, contexto);
            }
          }
        }

        // Reported as success even when rows were logged as errors; the Log holds the per-row
        // details.
        statusPrgoresso                         = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
        statusPrgoresso.Mensagem                = "Inscrições importadas com sucesso!";
        statusPrgoresso.Percentual              = 100;
        ProgressBar.AtualizaStatusProgresso(guidSessao, statusPrgoresso, contexto);
        #endregion Importação do arquivo

      }
      catch (RegraDeNegocioException er)
      {
        // Failures outside the row loop, such as a missing file or a failed deletion, reset
        // progress to 0 and show the message.
        statusPrgoresso                         = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
        statusPrgoresso.Percentual              = 0;
        statusPrgoresso.Mensagem                = "Erro: " + er.Message.RetirarTagHtml();
        statusPrgoresso.StatusAtual             = "";
        ProgressBar.AtualizaStatusProgresso(guidSessao, statusPrgoresso, contexto);
      }
      catch (System.Exception er)
      {
        statusPrgoresso                         = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
        statusPrgoresso.Percentual              = 0;
        statusPrgoresso.Mensagem                = "Erro: " + er.Message;
        statusPrgoresso.StatusAtual             = "";
        ProgressBar.AtualizaStatusProgresso(guidSessao, statusPrgoresso, contexto);
      }
      finally
      {
        #region Apaga o arquivo e descarrega
        if (leitor != null)
        {
          leitor.Close();
          leitor.Dispose();
        }
        // Restores change detection on whichever context is current at this point.
        db.Configuration.AutoDetectChangesEnabled = true;
        // The uploaded file is removed whether the import succeeded or failed.
        ArquivosHelper.DeletarArquivo("~/Arquivos/Temp/", nomeArquivo, contexto);

        #endregion Apaga o arquivo e descarrega
      }
    }
    catch (System.Exception excepti)
    {
      // Catches failures that happen before the inner try, such as building the context. Any error
      // while reporting it is swallowed.
      try
      {
        statusPrgoresso             = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
        statusPrgoresso.Percentual  = 0;
        statusPrgoresso.Mensagem    = "Erro: " + excepti.Message;
        statusPrgoresso.StatusAtual = "";
        ProgressBar.AtualizaStatusProgresso(guidSessao, statusPrgoresso, contexto);
      }
      catch (System.Exception) { }
    }
  }

  /// <summary>
  /// Replaces the shared db with a new context on every call, so the client it returns, and the
  /// rest of the current row, use that new context. Eleven characters matches CPF, 14 matches CNPJ,
  /// and any other length returns null.
  /// </summary>
  public TAB_Clientes RetornaCliente(HttpContext contexto, string cpfCnpj)
  {
    CarregarVariaveis(contexto);
    TAB_Clientes cliente = null;
    switch (cpfCnpj.Length)
    {
      case 11:
        cliente = db.TAB_Clientes.Where(cli => cli.CPF.Equals(cpfCnpj)).FirstOrDefault();
        break;

      case 14:
        cliente = db.TAB_Clientes.Where(cli => cli.CNPJ.Equals(cpfCnpj)).FirstOrDefault();
        break;
    }
    return cliente;
  }
}
}
