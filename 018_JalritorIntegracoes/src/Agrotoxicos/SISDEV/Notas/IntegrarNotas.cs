namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Notas
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Net;
    using Jalritor.Integracoes.Agrotoxicos.Entidades;
    using Jalritor.Integracoes.Agrotoxicos.SISDEV.Entidades;
    using Jalritor.Integracoes.Agrotoxicos.SISDEV.Notas.Model;
    using Jalritor.Util.API;
    using Jalritor.Util.API.Entidades;
    using Jalritor.Util.UI.Mensagens.Exception;
    using Evvavex.Serialization.Json;
    using Evvavex.Util;

    /// <summary>
    /// Estrutura para comunicação com o sistema da SISDEV.
    /// </summary>
    internal class IntegrarNotas
    {
        /// <summary>
        /// Entidade com os dados de configurações da SISDEV.
        /// </summary>
        private ConfiguracoesSISDEV _configuracoesSISDEV;
        /// <summary>
        /// Indica se a operção realizada será gerada na SISDEV envio sementes.
        /// </summary>
        private bool envioNotaSementes;

        /// <summary>
        /// Inicializa uma nova instância da classe <see cref="IntegrarNotas"/>.
        /// </summary>
        /// <param name="configuracoesSISDEV">Entidade com os dados de configurações da SISDEV.</param>
        internal IntegrarNotas(ConfiguracoesSISDEV configuracoesSISDEV)
        {
            this._configuracoesSISDEV = configuracoesSISDEV;
            this.envioNotaSementes = false;
        }

        /// <summary>
        /// Envia as notas para a SISDEV.
        /// </summary>
        /// <param name="notas">Lista de notas à serem enviadas.</param>
        /// <param name="movimentarSementes">Indica se a movimentação será nos estoques de sementes.</param>
        /// <returns>Uma lista com o retorno das operações.</returns>
        internal List<NotaRetorno> EnviarNotas(List<Nota> notas, bool movimentarSementes)
        {
            // The flag is kept on the instance because the Post and Put methods read it to pick
            // the seed or pesticide endpoint. It is set again on every call, so one instance can
            // serve both kinds in turn, but not two calls at once.
            this.envioNotaSementes = movimentarSementes;
            List<NotaRetorno> retornos = new List<NotaRetorno>();

            foreach (Nota nota in notas)
            {
                // These are reset for each note so that an ID or error from one note never leaks
                // into the return rows of the next.
                bool cancelado = false;
                string motivo = string.Empty;
                int cod = 0;
                string json = "";

                try
                {
                    // A note that is both integrated and cancelled is sent as a cancellation. A
                    // note that is integrated and not cancelled matches neither branch, so nothing
                    // is sent and its items come back with an empty reason, marked as integrated.
                    if (nota.Integrada && nota.Cancelada)
                    {
                        cancelado = true;

                        // Outgoing notes are cancelled as sales. Incoming notes split on the
                        // return operation types: the three return types go to the return endpoint
                        // and every other incoming type goes to the entry endpoint. The two
                        // conditions below are exact complements, so every incoming note takes one
                        // of them.
                        if (nota.OperacaoSaida)
                        {
                            json = this.MontaJsonEnvio(nota, TipoEnvio.CancelarSaida, movimentarSementes);
                            this.PutCancelarSaida(json);
                        }
                        else if (!nota.OperacaoSaida && 
                            nota.TipoOperacao != TipoOperacao.DevolucaoNotaOrigem && 
                            nota.TipoOperacao != TipoOperacao.DevolucaoRemessaEntregaFutura &&
                            nota.TipoOperacao != TipoOperacao.DevolucaoCompraVendaEntregaFutura)
                        {
                            json = this.MontaJsonEnvio(nota, TipoEnvio.CancelarEntrada, movimentarSementes);
                            this.PutCancelarEntrada(json);
                        }
                        else if (!nota.OperacaoSaida && 
                            (nota.TipoOperacao == TipoOperacao.DevolucaoNotaOrigem || 
                            nota.TipoOperacao == TipoOperacao.DevolucaoRemessaEntregaFutura ||
                            nota.TipoOperacao == TipoOperacao.DevolucaoCompraVendaEntregaFutura))
                        {
                            json = this.MontaJsonEnvio(nota, TipoEnvio.CancelarDevolucao, movimentarSementes);
                            this.PutCancelarDevolucao(json);
                        }
                    }
                    else if (!nota.Integrada)
                    {
                        if (nota.OperacaoSaida)
                        {
                            json = this.MontaJsonEnvio(nota, TipoEnvio.Saida, movimentarSementes);
                            // Only entries and sales get a numeric ID back from the server into
                            // cod. Returns and cancellations leave it at zero, so IDIntegracao is
                            // 0 in their return rows.
                            cod = this.PostSaida(json);
                        }
                        else if (!nota.OperacaoSaida && 
                            nota.TipoOperacao != TipoOperacao.DevolucaoNotaOrigem && 
                            nota.TipoOperacao != TipoOperacao.DevolucaoRemessaEntregaFutura &&
                            nota.TipoOperacao != TipoOperacao.DevolucaoCompraVendaEntregaFutura)
                        {
                            json = this.MontaJsonEnvio(nota, TipoEnvio.Entrada, movimentarSementes);
                            cod = this.PostEntrada(json);
                        }
                        else if (!nota.OperacaoSaida && 
                            (nota.TipoOperacao == TipoOperacao.DevolucaoNotaOrigem || 
                            nota.TipoOperacao == TipoOperacao.DevolucaoRemessaEntregaFutura ||
                            nota.TipoOperacao == TipoOperacao.DevolucaoCompraVendaEntregaFutura))
                        {
                            json = this.MontaJsonEnvio(nota, TipoEnvio.Devolucao, movimentarSementes);
                            this.PostDevolucao(json);
                        }
                    }
                }
                catch (RegraDeNegocioException ex)
                {
                    // Every failure, whether a business rule, a network error or anything else, is
                    // turned into a message in motivo and does not stop the loop. One bad note
                    // never blocks the rest of the batch.
                    motivo = SISDEVHelper.TrataErro(ex.Message, Origem.IntegrarNota, false);
                }
                catch (WebException ex)
                {
                    motivo = SISDEVHelper.TrataErro(ex, Origem.IntegrarNota, false);
                }
                catch (Exception ex)
                {
                    motivo = SISDEVHelper.TrataErro(ex.Message, Origem.IntegrarNota, false);
                }
                finally
                {
                    // This success text from the error handler is cleared because an empty motivo
                    // is what marks a row as integrated below. Any other non-empty text counts as
                    // a failure.
                    if (motivo.Equals("Registro salvo com sucesso"))
                        motivo = "";

                    // inclui as notas e os itens nos objetos de retorno
                    foreach (NotaItem item in nota.NotaItens)
                    {
                        NotaRetorno notaRetorno = new NotaRetorno
                        {
                            CodNotas = item.CodNotas,
                            CodProdutos = item.CodProdutos,
                            Lote = item.NumeroLote,
                            IDIntegracao = cod,
                            Integrado = motivo == "",
                            IntegradoCancelamento = cancelado,
                            Motivo = motivo
                        };

                        retornos.Add(notaRetorno);
                    }
                }
            }

            return retornos;
        }

        /// <summary>
        /// Monta o Json para envio para a SISDEV.
        /// </summary>
        /// <param name="nota">Nota à ser enviada.</param>
        /// <param name="tipo">Tipo do envio.</param>
        /// <param name="movimentaSementes">Indica se a movimentação será em sementes.</param>
        /// <returns>O Json com os dados da nota para envio a SISDEV.</returns>
        private string MontaJsonEnvio(Nota nota, TipoEnvio tipo, bool movimentaSementes)
        {
            // Every TipoEnvio value has a case below, so the empty default is only returned for a
            // value outside the enum.
            string json = string.Empty;

            switch (tipo)
            {
                case TipoEnvio.Entrada:
                    if (movimentaSementes)
                    {
                        json = this.MontaJsonEntradaSementes(nota);
                    }
                    else
                    {
                        json = this.MontaJsonEntradaAgrotoxicos(nota);
                    }

                    break;

                case TipoEnvio.CancelarEntrada:
                    if (movimentaSementes)
                    {
                        json = this.MontaJsonCancelarEntradaSementes(nota);
                    }
                    else
                    {
                        json = this.MontaJsonCancelarEntradaAgrotoxicos(nota);
                    }

                    break;

                case TipoEnvio.Saida:
                    if (movimentaSementes)
                    {
                        json = this.MontaJsonSaidaSementes(nota);
                    }
                    else
                    {
                        json = this.MontaJsonSaidaAgrotoxicos(nota);
                    }

                    break;

                case TipoEnvio.CancelarSaida:
                    if (movimentaSementes)
                    {
                        json = this.MontaJsonCancelarSaidaSementes(nota);
                    }
                    else
                    {
                        json = this.MontaJsonCancelarSaidaAgrotoxicos(nota);
                    }

                    break;

                case TipoEnvio.Devolucao:
                    if (movimentaSementes)
                    {
                        json = this.MontaJsonDevolucaoSementes(nota);
                    }
                    else
                    {
                        json = this.MontaJsonDevolucaoAgrotoxicos(nota);
                    }

                    break;

                case TipoEnvio.CancelarDevolucao:
                    if (movimentaSementes)
                    {
                        json = this.MontaJsonCancelarDevolucaoSementes(nota);
                    }
                    else
                    {
                        json = this.MontaJsonCancelarDevolucaoAgrotoxicos(nota);
                    }

                    break;
            }

            return json;
        }

        /// <summary>
        /// Monta o Json de entrada de agrotoxicos para envio para a SISDEV.
        /// </summary>
        /// <param name="nota">Nota à ser enviada.</param>
        /// <returns>O Json com os dados da nota para envio a SISDEV.</returns>
        private string MontaJsonEntradaAgrotoxicos(Nota nota)
        {
            NotaEntrada notaEntrada = new NotaEntrada();

            notaEntrada.notaAgrotoxicos.codLancamentoUsuario = nota.CodNotas;
            notaEntrada.notaAgrotoxicos.cnpjRevenda = nota.CNPJEmpresa;
            notaEntrada.notaAgrotoxicos.hashRevenda = nota.RegistroHashEmpresa;
            // Entries sent from here always declare the origin as neither a storage company nor an
            // import.
            notaEntrada.notaAgrotoxicos.origemArmazenador = false;
            notaEntrada.notaAgrotoxicos.importacao = false;
            notaEntrada.notaAgrotoxicos.nrNf = nota.NumeroNF;
            notaEntrada.notaAgrotoxicos.serieNf = nota.SerieNF;
            notaEntrada.notaAgrotoxicos.dtNf = nota.DataEmissao;
            // The entry date is taken from the issue date, since the note carries no separate
            // receipt date.
            notaEntrada.notaAgrotoxicos.dtEntrada = nota.DataEmissao;
            // On an entry the note's client is the supplier, so the client document fills
            // cnpjFornecedor.
            notaEntrada.notaAgrotoxicos.cnpjFornecedor = nota.CPFCNPJCliente;

            ItemEntrada itemEntrada;

            foreach (NotaItem item in nota.NotaItens)
            {
                itemEntrada = new ItemEntrada();

                itemEntrada.codProduto = item.CodigoIntegracaoProduto;
                itemEntrada.lote = item.NumeroLote;
                itemEntrada.qntProduto = item.Quantidade;

                notaEntrada.notaAgrotoxicos.itens.Add(itemEntrada);
            }

            return JsonHelper.SerializeObject(notaEntrada.notaAgrotoxicos);
        }

        /// <summary>
        /// Monta o Json de saída de agrotoxicos para envio para a SISDEV.
        /// </summary>
        /// <param name="nota">Nota à ser enviada.</param>
        /// <returns>O Json com os dados da nota para envio a SISDEV.</returns>
        private string MontaJsonSaidaAgrotoxicos(Nota nota)
        {
            // se o cliente não for revenda, valida se a receita foi informada e integrada
            if (!nota.ClienteRevenda)
            {
                // Sales to end users need both a prescription number and an ART/TRT number on
                // every item. The prescription must also have been integrated first. Sales to
                // other retailers skip both checks. An empty string counts as missing, but this
                // check does not catch null.
                if (nota.NotaItens.Any(x => x.NumeroReceituario == "" || x.NumeroARTTRT == ""))
                    throw new Exception("Receita agronômica não informada na nota fiscal.");

                if (nota.NotaItens.Any(x => !x.ReceituarioIntegrado))
                    throw new Exception("Para integrar a nota fiscal, primeiro deve ser integrado a receita agronômica.");
            }

            NotaSaida notaSaida = new NotaSaida();

            notaSaida.notaAgrotoxicos.codLancamentoUsuario = nota.CodNotas;
            notaSaida.notaAgrotoxicos.cnpjRevenda = nota.CNPJEmpresa;
            notaSaida.notaAgrotoxicos.hashRevenda = nota.RegistroHashEmpresa;
            notaSaida.notaAgrotoxicos.nrNf = nota.NumeroNF;
            notaSaida.notaAgrotoxicos.serieNf = nota.SerieNF;
            notaSaida.notaAgrotoxicos.dataNf = nota.DataEmissao;
            notaSaida.notaAgrotoxicos.destinoForaMT = nota.ClienteForaEstado;
            notaSaida.notaAgrotoxicos.destinoRevenda = nota.ClienteRevenda;
            notaSaida.notaAgrotoxicos.destinoArmazenador = false;
            notaSaida.notaAgrotoxicos.cnpjUre = nota.CNPJEmpresaDescarteEmbalagem;
            notaSaida.notaAgrotoxicos.cpfCnpjDestino = nota.CPFCNPJCliente;
            notaSaida.notaAgrotoxicos.nomeDestino = nota.NomeCliente;
            notaSaida.notaAgrotoxicos.codMunicipio = nota.CodCidadeIBGECliente;
            // The server takes a single property per note, so only the first item's application
            // site is sent and any others are ignored. With no items the value is the default for
            // its type.
            notaSaida.notaAgrotoxicos.codPropriedade = nota.NotaItens.Select(x => x.CodigoIntegracaoLocalAplicacao).FirstOrDefault();

            ItemSaida itemSaida;

            foreach (NotaItem item in nota.NotaItens)
            {
                itemSaida = new ItemSaida();
                itemSaida.codProduto = item.CodigoIntegracaoProduto;
                itemSaida.lote = item.NumeroLote;
                // The item quantity is sent as the number of packages, not as a volume.
                itemSaida.qntEmbalagem = item.Quantidade;
                itemSaida.nrReceita = item.NumeroReceituario;
                itemSaida.nrArt = item.NumeroARTTRT;

                notaSaida.notaAgrotoxicos.itens.Add(itemSaida);
            }

            string json = JsonHelper.SerializeObject(notaSaida.notaAgrotoxicos);

            return json;
        }

        /// <summary>
        /// Monta o Json de de devolução de agrotoxicos para envio para a SISDEV.
        /// </summary>
        /// <param name="nota">Nota à ser enviada.</param>
        /// <returns>O Json com os dados da nota para envio a SISDEV.</returns>
        private string MontaJsonDevolucaoAgrotoxicos(Nota nota)
        {
            NotaDevolucao notaDevolucao = new NotaDevolucao();

            notaDevolucao.notaAgrotoxicos.codLancamentoUsuario = nota.CodNotas;
            notaDevolucao.notaAgrotoxicos.cnpjRevenda = nota.CNPJEmpresa;
            notaDevolucao.notaAgrotoxicos.hashRevenda = nota.RegistroHashEmpresa;
            // The return points at the original sale through the company's own code for it. That
            // sale must already be in SISDEV under that code.
            notaDevolucao.notaAgrotoxicos.codSaidaLancamentoUsuario = nota.CodNotaOrigem;
            notaDevolucao.notaAgrotoxicos.dataDevolucao = nota.DataEmissao;

            ItemDevolucao itemDevolucao;

            foreach (NotaItem item in nota.NotaItens)
            {
                itemDevolucao = new ItemDevolucao();
                itemDevolucao.codProduto = item.CodigoIntegracaoProduto;
                itemDevolucao.lote = item.NumeroLote;
                itemDevolucao.qntProduto = item.Quantidade;

                notaDevolucao.notaAgrotoxicos.itens.Add(itemDevolucao);
            }

            return JsonHelper.SerializeObject(notaDevolucao.notaAgrotoxicos);
        }

        /// <summary>
        /// Monta o Json de cancelar entrada de agrotoxicos para envio para a SISDEV.
        /// </summary>
        /// <param name="nota">Nota à ser enviada.</param>
        /// <returns>O Json com os dados da nota para envio a SISDEV.</returns>
        private string MontaJsonCancelarEntradaAgrotoxicos(Nota nota)
        {
            NotaCancelarEntrada notaCancelarEntrada = new NotaCancelarEntrada();

            notaCancelarEntrada.codLancamentoUsuario = nota.CodNotas;
            notaCancelarEntrada.cnpjRevenda = nota.CNPJEmpresa;
            notaCancelarEntrada.hashRevenda = nota.RegistroHashEmpresa;
            notaCancelarEntrada.origemArmazenador = false;
            notaCancelarEntrada.motivoCancelamento = nota.MotivoCancelamento;

            return JsonHelper.SerializeObject(notaCancelarEntrada);
        }

        /// <summary>
        /// Monta o Json de cancelar saída de agrotoxicos para envio para a SISDEV.
        /// </summary>
        /// <param name="nota">Nota à ser enviada.</param>
        /// <returns>O Json com os dados da nota para envio a SISDEV.</returns>
        private string MontaJsonCancelarSaidaAgrotoxicos(Nota nota)
        {
            NotaCancelarSaida notaCancelarSaida = new NotaCancelarSaida();

            notaCancelarSaida.codLancamentoUsuario = nota.CodNotas;
            notaCancelarSaida.cnpjRevenda = nota.CNPJEmpresa;
            notaCancelarSaida.hashRevenda = nota.RegistroHashEmpresa;
            notaCancelarSaida.destinoArmazenador = false;
            notaCancelarSaida.motivoCancelamento = nota.MotivoCancelamento;

            return JsonHelper.SerializeObject(notaCancelarSaida);
        }

        /// <summary>
        /// Monta o Json de cancelar devolução de agrotoxicos para envio para a SISDEV.
        /// </summary>
        /// <param name="nota">Nota à ser enviada.</param>
        /// <returns>O Json com os dados da nota para envio a SISDEV.</returns>
        private string MontaJsonCancelarDevolucaoAgrotoxicos(Nota nota)
        {
            NotaCancelarDevolucao notaCancelarDevolucao = new NotaCancelarDevolucao();

            notaCancelarDevolucao.codLancamentoUsuario = nota.CodNotas;
            notaCancelarDevolucao.cnpjRevenda = nota.CNPJEmpresa;
            notaCancelarDevolucao.hashRevenda = nota.RegistroHashEmpresa;
            notaCancelarDevolucao.motivoCancelamento = nota.MotivoCancelamento;

            return JsonHelper.SerializeObject(notaCancelarDevolucao);
        }

        /// <summary>
        /// Monta o Json de entrada de sementes para envio para a SISDEV.
        /// </summary>
        /// <param name="nota">Nota à ser enviada.</param>
        /// <returns>O Json com os dados da nota para envio a SISDEV.</returns>
        private string MontaJsonEntradaSementes(Nota nota)
        {
            NotaEntrada notaEntrada = new NotaEntrada();

            notaEntrada.notaSementes.cnpjRevenda = nota.CNPJEmpresa;
            notaEntrada.notaSementes.hashRevenda = nota.RegistroHashEmpresa;
            notaEntrada.notaSementes.origemArmazenador = false;
            notaEntrada.notaSementes.cnpjFornecedor = nota.CPFCNPJCliente;
            notaEntrada.notaSementes.codMunicipioFornecedor = nota.CodCidadeIBGECliente;
            notaEntrada.notaSementes.renasemFornecedor = nota.ClienteRenasem;
            notaEntrada.notaSementes.nomeFornecedor = nota.NomeCliente;
            notaEntrada.notaSementes.nrNf = nota.NumeroNF;
            notaEntrada.notaSementes.serieNf = nota.SerieNF;
            notaEntrada.notaSementes.dtNf = nota.DataEmissao;
            notaEntrada.notaSementes.dataEntrada = nota.DataEmissao;
            // The product type code is fixed at 2 for every seed entry. This value is also
            // repeated in MontaJsonSaidaSementes.
            notaEntrada.notaSementes.codTipoProduto = 2;
            notaEntrada.notaSementes.codLancamentoUsuario = nota.CodNotas;

            ItemEntradaSementes itemEntrada;

            foreach (NotaItem item in nota.NotaItens)
            {
                itemEntrada = new ItemEntradaSementes();

                itemEntrada.codCultivar = item.CodCultivar;
                itemEntrada.codCategoriaSementes = item.CodCategoriaSementes;
                // The source property is NrDarIdea and the target is nrDarIndea. The two names
                // differ by design of the models and are mapped one to one.
                itemEntrada.nrDarIndea = item.NrDarIdea;
                itemEntrada.nrDarFase = item.NrDarFase;
                itemEntrada.lote = item.NumeroLote;
                itemEntrada.qntProduto = item.Quantidade;

                notaEntrada.notaSementes.itens.Add(itemEntrada);
            }

            return JsonHelper.SerializeObject(notaEntrada.notaSementes);
        }

        /// <summary>
        /// Monta o Json de saída de sementes para envio para a SISDEV.
        /// </summary>
        /// <param name="nota">Nota à ser enviada.</param>
        /// <returns>O Json com os dados da nota para envio a SISDEV.</returns>
        private string MontaJsonSaidaSementes(Nota nota)
        {
            NotaSaida notaSaida = new NotaSaida();

            notaSaida.notaSementes.cnpjRevenda = nota.CNPJEmpresa;
            notaSaida.notaSementes.hashRevenda = nota.RegistroHashEmpresa;
            notaSaida.notaSementes.destinoArmazenador = false;
            notaSaida.notaSementes.nrNf = nota.NumeroNF;
            notaSaida.notaSementes.serieNf = nota.SerieNF;
            notaSaida.notaSementes.dtNf = nota.DataEmissao;
            notaSaida.notaSementes.destinoRevenda = nota.ClienteRevenda;
            notaSaida.notaSementes.codTipoProduto = 2;
            notaSaida.notaSementes.renasemDestino = nota.ClienteRenasem;
            notaSaida.notaSementes.nomeDestino = nota.NomeCliente;
            notaSaida.notaSementes.cpfCnpjDestino = nota.CPFCNPJCliente;
            notaSaida.notaSementes.codMunicipioDestino = nota.CodCidadeIBGECliente;
            notaSaida.notaSementes.codLancamentoUsuario = nota.CodNotas;

            ItemSaidaSementes itemSaida;

            foreach (NotaItem item in nota.NotaItens)
            {
                itemSaida = new ItemSaidaSementes();
                itemSaida.codCultivar = item.CodCultivar;
                itemSaida.lote = item.NumeroLote;
                itemSaida.qntProduto = item.Quantidade;

                notaSaida.notaSementes.itens.Add(itemSaida);
            }

            return JsonHelper.SerializeObject(notaSaida.notaSementes);
        }

        /// <summary>
        /// Monta o Json de devolução de sementes para envio para a SISDEV.
        /// </summary>
        /// <param name="nota">Nota à ser enviada.</param>
        /// <returns>O Json com os dados da nota para envio a SISDEV.</returns>
        private string MontaJsonDevolucaoSementes(Nota nota)
        {
            Model.NotaDevolucao notaDevolucao = new Model.NotaDevolucao();

            notaDevolucao.notaSementes.cnpjRevenda = nota.CNPJEmpresa;
            notaDevolucao.notaSementes.hashRevenda = nota.RegistroHashEmpresa;
            // This links to the original sale's own code, the same as in the pesticide return.
            notaDevolucao.notaSementes.codSaidaLancamentoUsuario = nota.CodNotaOrigem;
            notaDevolucao.notaSementes.codLancamentoUsuario = nota.CodNotas;
            notaDevolucao.notaSementes.dataDevolucao = nota.DataEmissao;

            Model.ItemDevolucaoSementes itemDevolucao;

            foreach (NotaItem item in nota.NotaItens)
            {
                itemDevolucao = new Model.ItemDevolucaoSementes();
                itemDevolucao.codCultivar = item.CodCultivar;
                itemDevolucao.lote = item.NumeroLote;
                itemDevolucao.qntProduto = item.Quantidade;

                notaDevolucao.notaSementes.itens.Add(itemDevolucao);
            }

            return JsonHelper.SerializeObject(notaDevolucao.notaSementes);
        }

        /// <summary>
        /// Monta o Json de cancelar entrada de sementes para envio para a SISDEV.
        /// </summary>
        /// <param name="nota">Nota à ser enviada.</param>
        /// <returns>O Json com os dados da nota para envio a SISDEV.</returns>
        private string MontaJsonCancelarEntradaSementes(Nota nota)
        {
            NotaCancelarEntrada notaCancelarEntrada = new NotaCancelarEntrada();

            notaCancelarEntrada.cnpjRevenda = nota.CNPJEmpresa;
            notaCancelarEntrada.hashRevenda = nota.RegistroHashEmpresa;
            notaCancelarEntrada.origemArmazenador = false;
            notaCancelarEntrada.codLancamentoUsuario = nota.CodNotas;
            notaCancelarEntrada.motivoCancelamento = nota.MotivoCancelamento;

            return JsonHelper.SerializeObject(notaCancelarEntrada);
        }

        /// <summary>
        /// Monta o Json de cancelar saida de sementes para envio para a SISDEV.
        /// </summary>
        /// <param name="nota">Nota à ser enviada.</param>
        /// <returns>O Json com os dados da nota para envio a SISDEV.</returns>
        private string MontaJsonCancelarSaidaSementes(Nota nota)
        {
            NotaCancelarSaida notaCancelarSaida = new NotaCancelarSaida();

            notaCancelarSaida.cnpjRevenda = nota.CNPJEmpresa;
            notaCancelarSaida.hashRevenda = nota.RegistroHashEmpresa;
            notaCancelarSaida.destinoArmazenador = false;
            notaCancelarSaida.codLancamentoUsuario = nota.CodNotas;
            notaCancelarSaida.motivoCancelamento = nota.MotivoCancelamento;

            return JsonHelper.SerializeObject(notaCancelarSaida);
        }

        /// <summary>
        /// Monta o Json de cancelar devolução de sementes para envio para a SISDEV.
        /// </summary>
        /// <param name="nota">Nota à ser enviada.</param>
        /// <returns>O Json com os dados da nota para envio a SISDEV.</returns>
        private string MontaJsonCancelarDevolucaoSementes(Nota nota)
        {
            NotaCancelarDevolucao notaCancelarDevolucao = new NotaCancelarDevolucao();

            notaCancelarDevolucao.cnpjRevenda = nota.CNPJEmpresa;
            notaCancelarDevolucao.hashRevenda = nota.RegistroHashEmpresa;
            notaCancelarDevolucao.codLancamentoUsuario = nota.CodNotas;
            notaCancelarDevolucao.motivoCancelamento = nota.MotivoCancelamento;

            return JsonHelper.SerializeObject(notaCancelarDevolucao);
        }

        /// <summary>
        /// Enviar o json de entrada para a SISDEV.
        /// </summary>
        /// <param name="json">Json com os dados para o envio.</param>
        /// <returns>O código da SISDEV.</returns>
        private int PostEntrada(string json)
        {
            // A cancellation uses the same path as the entry itself, with PUT instead of POST. The
            // two methods must stay on matching endpoints.
            string endPoint = this.envioNotaSementes ? "/entradaSementesMudas" : "/entradaAgrotoxico";

            ParameterHeader parameterHeaderToken = SISDEVHelper.RetornaParameterHeader();
            // Every request builds its own client and reads the token header again. No connection
            // or token is reused between notes.
            string IDIntegracao = new Comunicacao(this._configuracoesSISDEV.UrlBase, endPoint, "")
                .asParameterHeader(parameterHeaderToken)
                .asAuthenticationHeaderBasic(this._configuracoesSISDEV.Token)                
                .PostJsonAsync(json, null);

            // The server answers with the new ID on success and with error text otherwise. Any
            // non-numeric reply is raised as an exception with that text, which EnviarNotas then
            // records as the item's reason.
            if (!ConversorHelper.IsNumeric(IDIntegracao))
                throw new Exception(IDIntegracao);

            return ConversorHelper.Int(IDIntegracao);
        }

        /// <summary>
        /// Enviar o json de saida para a SISDEV.
        /// </summary>
        /// <param name="json">Json com os dados para o envio.</param>
        /// <returns>O código da SISDEV.</returns>
        private int PostSaida(string json)
        {
            string endPoint = this.envioNotaSementes ? "/saidaSementesMudas" : "/saidaAgrotoxico";

            ParameterHeader parameterHeaderToken = SISDEVHelper.RetornaParameterHeader();
            string IDIntegracao = new Comunicacao(this._configuracoesSISDEV.UrlBase, endPoint, "")
                .asParameterHeader(parameterHeaderToken)
                .asAuthenticationHeaderBasic(this._configuracoesSISDEV.Token)                
                .PostJsonAsync(json, null);

            if (!ConversorHelper.IsNumeric(IDIntegracao))
                throw new Exception(IDIntegracao);

            return ConversorHelper.Int(IDIntegracao);
        }

        /// <summary>
        /// Enviar o json de devolução para a SISDEV.
        /// </summary>
        /// <param name="json">Json com os dados para o envio.</param>
        private void PostDevolucao(string json)
        {
            string endPoint = this.envioNotaSementes ? "/devolucaoSementesMudas" : "/devolucaoAgrotoxico";

            ParameterHeader parameterHeaderToken = SISDEVHelper.RetornaParameterHeader();
            string IDIntegracao = new Comunicacao(this._configuracoesSISDEV.UrlBase, endPoint, "")
                .asParameterHeader(parameterHeaderToken)
                .asAuthenticationHeaderBasic(this._configuracoesSISDEV.Token)
                .PostJsonAsync(json, null);

            // The ID in the reply is only checked to be numeric. It is then dropped, which is why
            // returns have no integration code.
            if (!ConversorHelper.IsNumeric(IDIntegracao))
                throw new Exception(IDIntegracao);
        }

        /// <summary>
        /// Enviar o json de cancelar entrada para a SISDEV.
        /// </summary>
        /// <param name="json">Json com os dados para o envio.</param>
        private void PutCancelarEntrada(string json)
        {
            string endPoint = this.envioNotaSementes ? "/entradaSementesMudas" : "/entradaAgrotoxico";

            ParameterHeader parameterHeaderToken = SISDEVHelper.RetornaParameterHeader();
            string IDIntegracao = new Comunicacao(this._configuracoesSISDEV.UrlBase, endPoint, "")
                .asParameterHeader(parameterHeaderToken)
                .asAuthenticationHeaderBasic(this._configuracoesSISDEV.Token)                
                .PutJsonAsync(json, null);

            // Cancellations are also judged by a numeric reply. Any other body counts as a
            // failure, even when the HTTP request itself succeeded.
            if (!ConversorHelper.IsNumeric(IDIntegracao))
                throw new Exception(IDIntegracao);
        }

        /// <summary>
        /// Enviar o json de cancelar saida para a SISDEV.
        /// </summary>
        /// <param name="json">Json com os dados para o envio.</param>
        private void PutCancelarSaida(string json)
        {
            string endPoint = this.envioNotaSementes ? "/saidaSementesMudas" : "/saidaAgrotoxico";

            ParameterHeader parameterHeaderToken = SISDEVHelper.RetornaParameterHeader();
            string IDIntegracao = new Comunicacao(this._configuracoesSISDEV.UrlBase, endPoint, "")
                .asParameterHeader(parameterHeaderToken)
                .asAuthenticationHeaderBasic(this._configuracoesSISDEV.Token)                
                .PutJsonAsync(json, null);

            if (!ConversorHelper.IsNumeric(IDIntegracao))
                throw new Exception(IDIntegracao);
        }

        /// <summary>
        /// Enviar o json de cancelar devolução para a SISDEV.
        /// </summary>
        /// <param name="json">Json com os dados para o envio.</param>
        private void PutCancelarDevolucao(string json)
        {
            string endPoint = this.envioNotaSementes ? "/devolucaoSementesMudas" : "/devolucaoAgrotoxico";

            ParameterHeader parameterHeaderToken = SISDEVHelper.RetornaParameterHeader();
            string IDIntegracao = new Comunicacao(this._configuracoesSISDEV.UrlBase, endPoint, "")
                .asParameterHeader(parameterHeaderToken)
                .asAuthenticationHeaderBasic(this._configuracoesSISDEV.Token)
                .PutJsonAsync(json, null);

            if (!ConversorHelper.IsNumeric(IDIntegracao))
                throw new Exception(IDIntegracao);
        }

        /// <summary>
        /// Enum para controle dos tipos de comunicação das notas.
        /// </summary>
        private enum TipoEnvio
        {
            /// <summary>
            /// These values are used only inside this class to pick the JSON builder. They are
            /// never sent to the server.
            /// </summary>
            Entrada = 1,
            Saida = 2,
            Devolucao = 3,
            CancelarEntrada = 4,
            CancelarSaida = 5,
            CancelarDevolucao = 6
        }
    }
}
