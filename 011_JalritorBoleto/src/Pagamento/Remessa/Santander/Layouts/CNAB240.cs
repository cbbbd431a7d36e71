using Evvavex.Util;
using Jalritor.Boleto.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using UtilPagamento = Jalritor.Boleto.Pagamento.UtilPagamento;

namespace Jalritor.Boleto.Pagamento.Remessa.Santander.Layouts
{
    /// <summary>
    /// Builds one CNAB 240 payment remittance: a file header, one batch per payment group that has
    /// at least one bill, and a file trailer. Counters live on the instance, so one object must not
    /// build two files at the same time.
    /// </summary>
    internal class CNAB240
    {
        private Entidades.MV_RemessaPagamento _remessaPagamento;
        private int _totalRegistrosArquivo;
        private int _totalLotesArquivo;
        private int _sequencial;

        internal CNAB240(Entidades.MV_RemessaPagamento remessaPagamento)
        {
            _remessaPagamento = remessaPagamento;
        }

        /// <summary>
        /// Only the Sistema and Finnet file types get a name and extension; any other type leaves
        /// both unset but the content is still generated.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivo = new MV_Arquivo();

            try
            {
                switch (_remessaPagamento.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // Name carries day and month of generation plus the file sequence, so two
                        // files on the same day need different SequenciaArquivo values to get
                        // different names.
                        arquivo.Nome = string.Format("PG{0:ddMM}{1:00}.REM", DateTime.Now, _remessaPagamento.SequenciaArquivo);
                        arquivo.Extensao = Extencion.REM;
                        break;
                    case TipoArquivo.Finnet:
                        arquivo.Nome = string.Format("PGF.{0:000}.{1}.{2:ddMMyy}{3}.REM", _remessaPagamento.EmitenteBanco.NumeroBancoNomenclaturaFinnet, _remessaPagamento.EmitenteBanco.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaPagamento.SequencialPagamentoFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                }

                arquivo.Conteudo = GerarRemessa();
            }
            catch (Exception ex)
            {
                // Rewraps any failure with the same message, keeping the original as the inner
                // exception.
                throw new Exception(ex.Message, ex);
            }

            return arquivo;
        }

        /// <summary>
        /// Resets the file counters first, so the trailer counts only this run's records even when
        /// Gerar is called again on the same instance.
        /// </summary>
        private string GerarRemessa()
        {
            StringBuilder linha = new StringBuilder();
            _totalRegistrosArquivo = 0;
            _totalLotesArquivo = 0;

            List<Entidades.MV_Titulo> tedDOCMesmaTitularidade = new List<Entidades.MV_Titulo>();
            List<Entidades.MV_Titulo> tedDOCOutraTitularidade = new List<Entidades.MV_Titulo>();
            List<Entidades.MV_Titulo> pagamentoPix = new List<Entidades.MV_Titulo>();
            List<Entidades.MV_Titulo> pagamentoPixQR = new List<Entidades.MV_Titulo>();
            List<Entidades.MV_Titulo> concessionariasTributos = new List<Entidades.MV_Titulo>();
            // Classification order matters: Pix transfer and Pix QR are checked before the bar
            // code bank prefix, so a Pix bill never lands in a bar code batch even if its code
            // starts with this bank's number. A bill whose first three bar code digits equal the
            // bank number is placed in the same-bank batch before the utility/tax test is reached.
            foreach (Entidades.MV_Titulo mV_Titulo in _remessaPagamento.Titulos)
            {
                if (mV_Titulo.FormaLancamento == UtilPagamento.FormaLancamento.PIXTransferencia)
                {
                    pagamentoPix.Add(mV_Titulo);
                }
                else if (mV_Titulo.FormaLancamento == UtilPagamento.FormaLancamento.PIXQRCode)
                {
                    pagamentoPixQR.Add(mV_Titulo);
                }
                else if (ConversorHelper.Int(TextoHelper.Substring(mV_Titulo.CodigoBarras, 0, 3)) == _remessaPagamento.EmitenteBanco.NumeroBanco)
                    tedDOCMesmaTitularidade.Add(mV_Titulo);
                else if (mV_Titulo.TipoCodigoBarrasPagamento == UtilPagamento.TipoCodigoBarrasPagamento.ConcessionariasTributos)
                {
                    concessionariasTributos.Add(mV_Titulo);
                }
                else
                    tedDOCOutraTitularidade.Add(mV_Titulo);
            }

            // Header must be built before any batch because it adds the first record to
            // _totalRegistrosArquivo.
            linha.AppendLine(GerarHeader());

            if (tedDOCMesmaTitularidade.Count > 0)
                linha.Append(GerarLote(tedDOCMesmaTitularidade, "30"));

            if (tedDOCOutraTitularidade.Count > 0)
                linha.Append(GerarLote(tedDOCOutraTitularidade, "31"));

            if (pagamentoPix.Count > 0)
                linha.Append(GerarLote(pagamentoPix, "45"));

            if (pagamentoPixQR.Count > 0)
                linha.Append(GerarLote(pagamentoPixQR, "47"));

            // Utility and tax bills go in their own batch with segment O records, using the
            // "11" code for utility and tax payments with bar code.
            if (concessionariasTributos.Count > 0)
                linha.Append(GerarLoteConcessionariasTributos(concessionariasTributos, "11"));

            // Trailer must be built last: it reads the batch and record totals gathered by every
            // batch before it.
            linha.AppendLine(GerarTrailer());

            return linha.ToString();
        }

        private string GerarHeader()
        {
            StringBuilder linha = new StringBuilder();
            Entidades.MV_EmitenteBanco emitente = _remessaPagamento.EmitenteBanco;

            _totalRegistrosArquivo++;

            linha.AppendFormat("{0:000}", emitente.NumeroBanco); //Código do Banco na Câmara de Compensação
            linha.Append("0000"); //Lote de Serviço
            linha.Append("0"); //Tipo de Registro
            linha.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita)); //Uso Exclusivo FEBRABAN/CNAB
            // Inscription type: 11 digits or fewer is treated as a CPF (1), longer as a CNPJ (2).
            // A null document also gives 2, because the lifted comparison with null is false.
            if (emitente.Emi_CNPJ?.Length <= 11)
                linha.Append("1");
            else
                linha.Append("2");
            linha.Append(FuncoesHelper.FormataCampo(emitente.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)); //Número de Inscrição da Empresa
            linha.Append(FuncoesHelper.FormataCampo(emitente.Convenio, 20, " ", AlinhametoValor.Esquerda)); //Código do Convênio no Banco
            linha.Append(FuncoesHelper.FormataCampo(emitente.Agencia, 5, "0", AlinhametoValor.Direita)); //Agência Mantenedora da Conta
            linha.Append(FuncoesHelper.FormataCampo(emitente.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda)); //Dígito Verificador da Agência
            linha.Append(FuncoesHelper.FormataCampo(emitente.Conta, 12, "0", AlinhametoValor.Direita)); //Número da Conta Corrente
            linha.Append(FuncoesHelper.FormataCampo(emitente.DigitoConta, 1, " ", AlinhametoValor.Esquerda)); //Dígito Verificador da Conta
            linha.Append(" "); //Dígito Verificador da Ag/Conta
            linha.Append(FuncoesHelper.FormataCampo(emitente.Emi_RazaoSocial.RemoveAcentos(), 30, " ", AlinhametoValor.Esquerda).ToUpper()); //Nome da Empresa
            linha.Append(FuncoesHelper.FormataCampo(FuncoesHelper.DescricaoBanco(emitente.NumeroBanco), 30, " ", AlinhametoValor.Esquerda).ToUpper()); //Nome do Banco
            linha.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //Uso exclusivo FEBRABAN/CNAB
            linha.Append("1"); //Código Remessa/Retorno
            linha.AppendFormat("{0:ddMMyyyy}", DateTime.Now); //Data de Geração do Arquivo
            linha.AppendFormat("{0:HHmmss}", DateTime.Now); //Hora de Geração do Arquivo
            linha.AppendFormat("{0:000000}", _remessaPagamento.SequenciaArquivo); //Número Sequencial do Arquivo
            linha.Append("060"); //Número da Versão do Layout do Arquivo
            linha.Append("00000"); //Densidade de Gravação do Arquivo
            linha.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita)); //Uso exclusivo FEBRABAN/CNAB

            return linha.ToString();
        }

        /// <summary>
        /// Restarts the in-batch record sequence, so every batch numbers its detail records from 1.
        /// </summary>
        private string GerarLote(List<Entidades.MV_Titulo> titulos, string formaPagamento)
        {
            StringBuilder linha = new StringBuilder();
            _sequencial = 0;

            linha.AppendLine(GerarHeaderLote(formaPagamento));
            linha.Append(GerarDetalhe(titulos));
            linha.AppendLine(GerarTrailerLote(titulos));

            return linha.ToString();
        }

        private string GerarLoteConcessionariasTributos(List<Entidades.MV_Titulo> titulos, string formaPagamento)
        {
            StringBuilder linha = new StringBuilder();
            _sequencial = 0;

            linha.AppendLine(GerarHeaderLote(formaPagamento));
            linha.Append(GerarDetalheConcessionariasTributos(titulos));
            linha.AppendLine(GerarTrailerLote(titulos));

            return linha.ToString();
        }

        private string GerarHeaderLote(string formaPagamento)
        {
            StringBuilder linha = new StringBuilder();
            Entidades.MV_EmitenteBanco emitente = _remessaPagamento.EmitenteBanco;

            // Batch number is taken from this increment; detail and batch trailer records reuse
            // _totalLotesArquivo, so they must be written before the next batch header.
            _totalLotesArquivo++;

            linha.AppendFormat("{0:000}", emitente.NumeroBanco); //Código do Banco na Câmara de Compensação
            linha.AppendFormat("{0:0000}", _totalLotesArquivo); //Lote de Serviço
            linha.Append("1"); //Tipo de Registro
            linha.Append("C"); //Tipo de Operação
            linha.Append("20"); //Tipo de Serviço
            linha.Append(formaPagamento); //Forma de Lançamento
            linha.Append("030"); //Número da Versão do Layout do Lote
            linha.Append(" "); //Uso Exclusivo FEBRABAN/CNAB
            if (emitente.Emi_CNPJ?.Length <= 11)
                linha.Append("1");
            else
                linha.Append("2");
            linha.Append(FuncoesHelper.FormataCampo(emitente.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)); //Número de Inscrição da Empresa
            linha.Append(FuncoesHelper.FormataCampo(emitente.Convenio, 20, " ", AlinhametoValor.Esquerda)); //Código do Convênio no Banco
            linha.Append(FuncoesHelper.FormataCampo(emitente.Agencia, 5, "0", AlinhametoValor.Direita)); //Agência Mantenedora da Conta
            linha.Append(FuncoesHelper.FormataCampo(emitente.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda)); //Dígito Verificador da Agência
            linha.Append(FuncoesHelper.FormataCampo(emitente.Conta, 12, "0", AlinhametoValor.Direita)); //Número da Conta Corrente
            linha.Append(FuncoesHelper.FormataCampo(emitente.DigitoConta, 1, " ", AlinhametoValor.Esquerda)); //Dígito Verificador da Conta
            linha.Append(" "); //Dígito Verificador da Ag/Conta
            linha.Append(FuncoesHelper.FormataCampo(emitente.Emi_RazaoSocial.RemoveAcentos(), 30, " ", AlinhametoValor.Esquerda).ToUpper()); //Nome da Empresa
            linha.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita)); //Mensagem 1                        
            linha.Append(FuncoesHelper.FormataCampo(emitente.Emi_Endereco.RemoveAcentos(), 30, " ", AlinhametoValor.Esquerda).ToUpper()); //Logradouro
            linha.Append(FuncoesHelper.FormataCampo(emitente.Emi_Numero.SomenteNumeros(), 5, " ", AlinhametoValor.Direita)); //Número
            linha.Append(FuncoesHelper.FormataCampo(emitente.Emi_Complemento.RemoveAcentos(), 15, " ", AlinhametoValor.Esquerda).ToUpper()); //Complemento
            linha.Append(FuncoesHelper.FormataCampo(emitente.Emi_Cidade.RemoveAcentos(), 20, " ", AlinhametoValor.Esquerda).ToUpper()); //Cidade
            linha.Append(FuncoesHelper.FormataCampo(emitente.Emi_CEP.SomenteNumeros(), 8, "0", AlinhametoValor.Direita)); //C.E.P.
            // Written as is, with no padding or truncation, so the state field stays fixed-width
            // only when the value is exactly two characters.
            linha.Append(emitente.Emi_Estado); //Estado                                  
            linha.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Direita)); //Indicativo de forma de pagamento          
            linha.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //Uso exclusivo FEBRABAN/CNAB

            return linha.ToString();
        }

        private string GerarDetalhe(List<Entidades.MV_Titulo> titulos)
        {
            StringBuilder linha = new StringBuilder();
            foreach (Entidades.MV_Titulo titulo in titulos)
            {
                // Every bill writes a J and a J-52 record, plus a B record for Pix transfers, each
                // adding one to _sequencial, so a batch of 3 Pix transfers has 9 detail records.
                linha.AppendLine(GerarDetalheSegmentoJ(titulo));
                linha.AppendLine(GerarDetalheSegmentoJ52(titulo));

                if (titulo.FormaLancamento == UtilPagamento.FormaLancamento.PIXTransferencia)
                {
                    linha.AppendLine(GerarDetalheSegmentoB(titulo));
                }
            }

            return linha.ToString();
        }

        private string GerarDetalheConcessionariasTributos(List<Entidades.MV_Titulo> titulos)
        {
            StringBuilder linha = new StringBuilder();
            foreach (Entidades.MV_Titulo titulo in titulos)
            {
                linha.AppendLine(GerarDetalheSegmentoO(titulo));
            }

            return linha.ToString();
        }

        private string GerarDetalheSegmentoJ(Entidades.MV_Titulo titulo)
        {
            StringBuilder linha = new StringBuilder();
            Entidades.MV_EmitenteBanco emitente = _remessaPagamento.EmitenteBanco;

            _sequencial++;

            linha.AppendFormat("{0:000}", emitente.NumeroBanco); //Código do Banco na Câmara de Compensação
            linha.AppendFormat("{0:0000}", _totalLotesArquivo); //Lote de Serviço
            linha.Append("3"); //Tipo de Registro
            linha.AppendFormat("{0:00000}", _sequencial); //Número Sequencial do Registro no Lote
            linha.Append("J"); //Código do Segmento do Registro Detalhe
            linha.Append("0"); //Tipo de Movimento
            // Uses the account's configured instruction code when set, otherwise "00"; the
            // configured value is written without padding, so it must be two characters.
            if (string.IsNullOrWhiteSpace(emitente.CodigoInstrucaoMovimentoPagamento))
                linha.Append("00"); //Tipo/Código Instrução para Movimento
            else
                linha.Append(emitente.CodigoInstrucaoMovimentoPagamento); //Tipo/Código Instrução para Movimento
            linha.Append(FuncoesHelper.FormataCampo(titulo.CodigoBarras, 44, "0", AlinhametoValor.Direita)); //Código de Barras
            linha.Append(FuncoesHelper.FormataCampo(titulo.FornecedorNome.RemoveAcentos(), 30, " ", AlinhametoValor.Esquerda).ToUpper());  //Nome do Fornecedor
            linha.AppendFormat("{0:ddMMyyyy}", titulo.DataVencimento); //Data de Vencimento do Título
            // Amounts go in as whole cents: 1234.567 rounds to 1234.57, becomes 123457, written as
            // 000000000123457.
            linha.AppendFormat("{0:000000000000000}", titulo.ValorTitulo.Round(2) * 100); //Valor Nominal do Título
            linha.AppendFormat("{0:000000000000000}", titulo.ValorDesconto.Round(2) * 100); //Valor Desconto do Título
            linha.AppendFormat("{0:000000000000000}", titulo.ValorAcrescimo.Round(2) * 100); //Valor Acréscimo do Título
            linha.AppendFormat("{0:ddMMyyyy}", titulo.DataPagamento); //Data de pagamento do título
            linha.AppendFormat("{0:000000000000000}", titulo.ValorPagamento.Round(2) * 100); //Valor Pagto.Título
            linha.Append(FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita)); //Quantidade Documento                         
            linha.Append(FuncoesHelper.FormataCampo(titulo.NumeroSequencia, 20, " ", AlinhametoValor.Esquerda)); //Seu no.                                   
            linha.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Direita)); //Nosso no                       
            linha.Append("09"); //Moeda
            linha.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Direita)); //Uso exclusivo FEBRABAN/CNAB                       
            linha.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //Uso exclusivo FEBRABAN/CNAB

            return linha.ToString();
        }

        private string GerarDetalheSegmentoJ52(Entidades.MV_Titulo titulo)
        {
            StringBuilder linha = new StringBuilder();
            Entidades.MV_EmitenteBanco emitente = _remessaPagamento.EmitenteBanco;

            _sequencial++;

            linha.AppendFormat("{0:000}", emitente.NumeroBanco); //Código do Banco na Câmara de Compensação
            linha.AppendFormat("{0:0000}", _totalLotesArquivo); //Lote de Serviço
            linha.Append("3"); //Tipo de Registro
            linha.AppendFormat("{0:00000}", _sequencial); //Número Sequencial do Registro no Lote
            linha.Append("J"); //Código do Segmento do Registro Detalhe
            linha.Append(" "); //Tipo de Movimento
            linha.Append("00"); //Tipo/Código Instrução para Movimento
            linha.Append("52"); //Identificação do Registro Opcional            
            // This check uses the issuer's document, not the supplier's, for the payer block.
            if (emitente.Emi_CNPJ?.Length <= 11)
                linha.Append("1"); //Tipo da Empresa - 1 para CPF, 2 para CNPJ
            else
                linha.Append("2");
            linha.Append(FuncoesHelper.FormataCampo(emitente.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(emitente.Emi_RazaoSocial.RemoveAcentos(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            if (titulo.FornecedorCNPJCPF?.Length <= 11)
                linha.Append("1"); //Tipo do Fornecedor - 1 para CPF, 2 para CNPJ
            else
                linha.Append("2");
            linha.Append(FuncoesHelper.FormataCampo(titulo.FornecedorCNPJCPF, 15, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(titulo.FornecedorNome.RemoveAcentos(), 40, " ", AlinhametoValor.Esquerda).ToUpper());

            //Se for transferência PIX
            if (titulo.FormatoPagamento == UtilPagamento.FormatoPagamento.Pix)
            {
                linha.Append(FuncoesHelper.FormataCampo(titulo.PixPagamento, 77, " ", AlinhametoValor.Esquerda));
                linha.Append(FuncoesHelper.FormataCampo(" ", 32, " ", AlinhametoValor.Direita));
            }
            else
            {
                if (emitente.Emi_CNPJ?.Length <= 11)
                    linha.Append("1"); //Tipo da Empresa - 1 para CPF, 2 para CNPJ
                else
                    linha.Append("2");
                linha.Append(FuncoesHelper.FormataCampo(emitente.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
                linha.Append(FuncoesHelper.FormataCampo(emitente.Emi_RazaoSocial.RemoveAcentos(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
                linha.Append(FuncoesHelper.FormataCampo(" ", 53, " ", AlinhametoValor.Direita));
            }

            return linha.ToString();
        }

        private string GerarDetalheSegmentoB(Entidades.MV_Titulo titulo)
        {
            StringBuilder linha = new StringBuilder();
            Entidades.MV_EmitenteBanco emitente = _remessaPagamento.EmitenteBanco;

            _sequencial++;

            linha.AppendFormat("{0:000}", emitente.NumeroBanco); //Código do Banco na Câmara de Compensação
            linha.AppendFormat("{0:0000}", _totalLotesArquivo); //Lote de Serviço
            linha.Append("3"); //Tipo de Registro
            linha.AppendFormat("{0:00000}", _sequencial); //Número Sequencial do Registro no Lote
            linha.Append("B"); //Código do Segmento do Registro Detalhe
            // Bills without a key type are sent as CPF/CNPJ keys; the enum id is zero-padded to 2
            // digits.
            linha.Append(FuncoesHelper.FormataCampo(EnumHelper.RetornaIdDoEnumerado(titulo.TipoChavePIX ?? UtilPagamento.TipoChavePIX.CPFCNPJ).ToString(), 2, "0", AlinhametoValor.Direita));
            linha.Append(" "); //Tipo de Movimento            
            // Unlike the other records this reads Length directly, so a null issuer document
            // throws here instead of defaulting to 2.
            if (!(emitente.Emi_CNPJ.Length > 11))
                linha.Append("1");
            else
                linha.Append("2");
            linha.Append(FuncoesHelper.FormataCampo(emitente.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(" ", 30, " ", AlinhametoValor.Direita)); //Email do destinatário
            linha.Append(FuncoesHelper.FormataCampo(" ", 65, " ", AlinhametoValor.Direita)); //Mensagem 
            linha.Append(FuncoesHelper.FormataCampo(titulo.PixPagamento, 100, " ", AlinhametoValor.Esquerda));  // Chave PIX
            linha.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita)); //Uso exclusivo FEBRABAN/CNAB
            linha.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //Uso exclusivo FEBRABAN/CNAB

            return linha.ToString();
        }

        private string GerarDetalheSegmentoO(Entidades.MV_Titulo titulo)
        {
            StringBuilder linha = new StringBuilder();
            Entidades.MV_EmitenteBanco emitente = _remessaPagamento.EmitenteBanco;

            _sequencial++;

            linha.AppendFormat("{0:000}", emitente.NumeroBanco); //Código do Banco na Câmara de Compensação
            linha.AppendFormat("{0:0000}", _totalLotesArquivo); //Lote de Serviço
            linha.Append("3"); //Tipo de Registro
            linha.AppendFormat("{0:00000}", _sequencial); //Número Sequencial do Registro no Lote
            linha.Append("O"); //Código do Segmento do Registro Detalhe
            linha.Append("000"); //Tipo/Código Instrução para Movimento
            linha.Append(FuncoesHelper.FormataCampo(titulo.CodigoBarras, 48, "0", AlinhametoValor.Direita)); //Código de Barras
            var fornecedorNomeSemAcento = titulo.FornecedorNome.RemoveAcentos();
            linha.Append(FuncoesHelper.FormataCampo(fornecedorNomeSemAcento.ToUpper(), 30, " ", AlinhametoValor.Esquerda));  //Nome do Fornecedor
            linha.AppendFormat("{0:ddMMyyyy}", titulo.DataVencimento); //Data de Vencimento do Título
            linha.Append("REA"); //Moeda            
            linha.Append(FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita)); //Complemento
            linha.AppendFormat("{0:000000000000000}", titulo.ValorTitulo.Round(2) * 100); //Valor Nominal do Título
            linha.AppendFormat("{0:ddMMyyyy}", titulo.DataPagamento); //Data de Efetivação
            linha.AppendFormat("{0:000000000000000}", titulo.ValorPagamento.Round(2) * 100); //Valor Efetivação
            linha.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita)); //Número da Nota Fiscal (uso exclusivo do Concessionário)
            linha.Append(FuncoesHelper.FormataCampo("0", 9, "0", AlinhametoValor.Direita)); //Uso Exclusivo FEBRABAN/CNAB
            linha.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita)); //Tipo Movimento (para extrato Corporate Fácil)
            linha.Append(FuncoesHelper.FormataCampo(titulo.NumeroSequencia, 20, " ", AlinhametoValor.Esquerda)); //Seu Número            
            linha.Append(FuncoesHelper.FormataCampo(" ", 21, " ", AlinhametoValor.Direita)); //Nosso Número
            linha.Append(FuncoesHelper.FormataCampo(" ", 15, " ", AlinhametoValor.Direita)); //Número Protocolo
            linha.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //Uso exclusivo FEBRABAN/CNAB
            return linha.ToString();
        }

        /// <summary>
        /// Record count is the details plus the batch header and this trailer: 5 details give
        /// 000007. The total amount adds ValorPagamento and rounds the sum once.
        /// </summary>
        private string GerarTrailerLote(List<Entidades.MV_Titulo> titulos)
        {
            StringBuilder linha = new StringBuilder();

            linha.AppendFormat("{0:000}", _remessaPagamento.EmitenteBanco.NumeroBanco); //Código do Banco na Câmara de Compensação
            linha.AppendFormat("{0:0000}", _totalLotesArquivo); //Lote de Serviço
            linha.Append("5"); //Tipo de Registro
            linha.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda)); //Uso Exclusivo FEBRABAN/CNAB
            linha.AppendFormat("{0:000000}", _sequencial + 2); //Quantidade de Registros
            linha.AppendFormat("{0:000000000000000000}", titulos.Sum(x => x.ValorPagamento).Round(2) * 100); //Somatória dos Valores
            linha.Append(FuncoesHelper.FormataCampo("0", 18, "0", AlinhametoValor.Direita)); //Somatória das Quantidades
            linha.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Direita)); //Número Aviso de Débito
            linha.Append(FuncoesHelper.FormataCampo(" ", 165, " ", AlinhametoValor.Direita)); //Uso exclusivo FEBRABAN/CNAB
            linha.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //Uso exclusivo FEBRABAN/CNAB

            // Adds the same batch header + details + trailer count to the file total, which is why
            // the header does not add to it itself.
            _totalRegistrosArquivo += _sequencial + 2;

            return linha.ToString();
        }

        private string GerarTrailer()
        {
            StringBuilder linha = new StringBuilder();

            // Counts itself, so the file total is file header + every batch's records + this
            // trailer: one batch with 4 details gives 1 + 6 + 1 = 8.
            _totalRegistrosArquivo++;

            linha.AppendFormat("{0:000}", _remessaPagamento.EmitenteBanco.NumeroBanco); //Código do Banco na Câmara de Compensação
            linha.Append("9999"); //Lote de Serviço
            linha.Append("9"); //Tipo de Registro
            linha.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));
            linha.AppendFormat("{0:000000}", _totalLotesArquivo); //Quantidade de Lotes do Arquivo
            linha.AppendFormat("{0:000000}", _totalRegistrosArquivo); //Quantidade de Registros do Arquivo
            linha.Append(FuncoesHelper.FormataCampo(" ", 211, " ", AlinhametoValor.Esquerda)); //Uso exclusivo FEBRABAN/CNAB

            return linha.ToString();
        }
    }
}
