/*
 * Reads a CNAB 240 return file from FiltrosParamentros.DiretorioArquivo and produces MV_Titulos
 * entries in two groups: title entries, then tariff-only entries. The title pass builds an entry
 * from each segment T/U pair. For liquidation codes it reads one line ahead to see whether a code
 * 28 record for the same title follows and carries the tariff. Two flags coordinate that
 * look-ahead with the main read loop so the line read ahead is not lost. The tariff pass reads the
 * file twice, first listing write-off titles and then summing T and U tariffs for the rest.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;


namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class Banrisul : BancosBase
    {
        /// <summary>
        /// Title entries come first, then tariff entries. Each helper reopens the file by its path,
        /// so there are three reads in all.
        /// </summary>
        public override List<MV_Titulos> Carregar()
        {
            List<MV_Titulos> _Retorno = new List<MV_Titulos>();
            _Retorno.AddRange(CarregarRetornoBoleto());
            _Retorno.AddRange(CarregarRetornoTarifa());
            return _Retorno;
        }

        /// <summary>
        /// The current line may come from the look-ahead rather than from the outer ReadLine.
        /// Write-off fields are set on the entry already added to the list.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> _Retorno = new List<MV_Titulos>();
            MV_Titulos _Titulos = new MV_Titulos();

            // _linhaJaLida tells the outer loop that _linha already holds the look-ahead line, so
            // that pass skips ReadLine and works on it.
            bool _linhaJaLida = false;
            string _linha = string.Empty;
            decimal _tarifaTitulo = 0;
            string _nossoNumero = string.Empty;
            decimal _vValor = 0;
            string _dtCredito = string.Empty;
            string _dtPagamentoBoleto = string.Empty;

            // Liquidation code set built from the configured codes and a list holding "06" and
            // "17"; only T/U segments with one of these codes enter the write-off block.
            MV_CodigosLiquidacao _codigosLiquidacaoCarregar = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, new List<string>() { "06", "17" }, null);

            using (StreamReader _sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (_sr.BaseStream.CanRead)
                {
                    if (!_linhaJaLida)
                    {
                        _linha = _sr.ReadLine();
                    }
                    // Cleared at once so only a single outer pass reuses the look-ahead line.
                    _linhaJaLida = false;

                    if (_linha == null)
                    {
                        break;
                    }

                    // The inner loop runs once per line. It runs again on the look-ahead line when
                    // that line is not the matching code 28 record, handling it as a new record
                    // before the outer loop continues.
                    bool _processarLinha = true;
                    while (_processarLinha)
                    {
                        _processarLinha = false;

                        // A T segment starts a fresh entry. Amounts have two implied decimals,
                        // e.g. "000000000012345" is 123.45, and the due date is rebuilt as
                        // dd/MM/yyyy.
                        if (TextoHelper.Substring(_linha, 13, 1) == "T")
                        {
                            _Titulos = new MV_Titulos();

                            _Titulos.OcorrenciaCodigoRetorno = TextoHelper.Substring(_linha, 15, 2);
                            _Titulos.OcorrenciaCodigoMotivo = TextoHelper.Substring(_linha, 213, 2);
                            _Titulos.Layout = Layout.CNAB_240;
                            _Titulos.Numero = TextoHelper.Substring(_linha, 58, 15).Trim();
                            //Nosso numero extraido corretamente  para fazer a baixa do titulo
                            _Titulos.NossoNumero = TextoHelper.Substring(_linha, 37, 20).Trim();
                            _Titulos.Cliente = TextoHelper.Substring(_linha, 148, 40).Trim();
                            _Titulos.Valor = TextoHelper.Substring(_linha, 81, 15).Decimal() / 100;
                            _Titulos.DataVencimento = (TextoHelper.Substring(_linha, 73, 2) + "/" + TextoHelper.Substring(_linha, 75, 2) + "/" + TextoHelper.Substring(_linha, 77, 4)).Date();
                            _tarifaTitulo = TextoHelper.Substring(_linha, 198, 15).Decimal() / 100;
                        }

                        if (TextoHelper.Substring(_linha, 13, 1) == "U")
                        {
                            _Titulos.ValorRecebido = TextoHelper.Substring(_linha, 77, 15).Decimal() / 100;
                            _Titulos.Juros = TextoHelper.Substring(_linha, 17, 15).Decimal() / 100;
                            _Titulos.Multa = 0;
                            _Titulos.Desconto = TextoHelper.Substring(_linha, 32, 15).Decimal() / 100;
                            // The date at offset 137 becomes both the occurrence and payment date.
                            // The payment date is then cleared for codes other than 06 and 17,
                            // while DataOcorrencia keeps it.
                            _Titulos.DataPagamento = (TextoHelper.Substring(_linha, 137, 2) + "/" + TextoHelper.Substring(_linha, 139, 2) + "/" + TextoHelper.Substring(_linha, 141, 4)).Date();
                            _Titulos.DataOcorrencia = _Titulos.DataPagamento;
                            if (TextoHelper.Substring(_linha, 15, 2) != "06" && TextoHelper.Substring(_linha, 15, 2) != "17")
                            {
                                _Titulos.DataPagamento = null;
                            }

                            // Example: a T tariff of 1.50 plus a U tariff of 0.75 gives
                            // ValorTarifa 2.25.
                            _tarifaTitulo += TextoHelper.Substring(_linha, 107, 15).Decimal() / 100;
                            _Titulos.ValorTarifa = _tarifaTitulo;

                            // Added before the write-off block, which keeps editing this same
                            // object.
                            _Retorno.Add(_Titulos);
                        }

                        if ((TextoHelper.Substring(_linha, 13, 1) == "T" || TextoHelper.Substring(_linha, 13, 1) == "U") && _codigosLiquidacaoCarregar.CodigosLiquidacao240.Contains(TextoHelper.Substring(_linha, 15, 2)))
                        {
                            if (TextoHelper.Substring(_linha, 13, 1) == "T")
                            {
                                _nossoNumero = TextoHelper.Substring(_linha, 37, 20).Trim();
                                // Only remembers the title field for matching a later code 28
                                // record. continue ends this inner pass because _processarLinha is
                                // false, so T segments never trigger the look-ahead.
                                continue;
                            }

                            if (TextoHelper.Substring(_linha, 13, 1) == "U")
                            {
                                // The paid value is the amount at 77 plus the interest at 17, e.g.
                                // raw 10000 + 250 = 10250, scaled to 102.50. A zero sum stays 0.
                                _vValor = TextoHelper.Substring(_linha, 77, 15).Decimal() + TextoHelper.Substring(_linha, 17, 15).Decimal();

                                if (_vValor > 0)
                                {
                                    _vValor = _vValor / 100;
                                }

                                _dtPagamentoBoleto = TextoHelper.Substring(_linha, 137, 2) + "/" + TextoHelper.Substring(_linha, 139, 2) + "/" + TextoHelper.Substring(_linha, 141, 4);
                                _dtCredito = TextoHelper.Substring(_linha, 145, 2) + "/" + TextoHelper.Substring(_linha, 147, 2) + "/" + TextoHelper.Substring(_linha, 149, 4);
                                // Only the all-zero credit date falls back to today.
                                if (_dtCredito == "00/00/0000") _dtCredito = DateTime.Now.ToString("dd/MM/yyyy");
                                _Titulos.TipoRetorno = RetornaTipoRetorno(TextoHelper.Substring(_linha, 15, 2));
                            }

                            // Look-ahead: the next line is read here, and _linhaJaLida keeps it
                            // for the outer loop instead of reading past it.
                            _linha = _sr.ReadLine();
                            _linhaJaLida = true;

                            // A code 28 line whose field at 37 equals the remembered title field
                            // replaces the summed tariff with its own field at 198, scaled only
                            // when positive, and records 28 as the occurrence code. Any other line
                            // is queued for the inner loop through _processarLinha.
                            if (TextoHelper.Substring(_linha, 15, 2) == "28" && _nossoNumero == TextoHelper.Substring(_linha, 37, 20).Trim())
                            {
                                _tarifaTitulo = TextoHelper.Substring(_linha, 198, 15).Decimal();
                                if (_tarifaTitulo > 0)
                                {
                                    _tarifaTitulo = _tarifaTitulo / 100;
                                }

                                _Titulos.OcorrenciaCodigoRetorno = TextoHelper.Substring(_linha, 15, 2);
                                _Titulos.Layout = Layout.CNAB_240;
                            }
                            else
                            {
                                _processarLinha = true;
                            }

                            // These assignments run in both cases and still target the entry from
                            // the U segment, because the look-ahead line has not yet been parsed
                            // into a new entry. DataTarifa uses the credit date.
                            _Titulos.ValorTarifa = _tarifaTitulo;
                            _Titulos.DataCredito = _dtCredito.Date();
                            _Titulos.DataPagamentoBoleto = _dtPagamentoBoleto.Date();
                            _Titulos.DataTarifa = _dtCredito.Date();
                            _Titulos.ValorPago = _vValor;
                            _Titulos.Baixa = true;
                        }
                    }
                }
            }

            return _Retorno;
        }

        #region metodos

        /// <summary>
        /// Two-pass tariff extraction: titles listed with a write-off movement code are skipped
        /// unless their T segment carries code 28. Each kept title with a nonzero sum yields one
        /// tariff-only entry.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoTarifa()
        {
            List<MV_Titulos> _Retorno = new List<MV_Titulos>();
            string _linha = string.Empty;
            string _nossoNumero = string.Empty;
            string _dtArquivo = string.Empty;
            string _codTipoRetorno = string.Empty;
            string _dtVencimento = string.Empty;
            decimal _tarifaTitulo = 0;
            string _numeroNotaFiscal = string.Empty;
            List<string> _nossoNumeros = new List<string>();
            bool _liquidacaoTitulo = false;

            using (StreamReader _sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (_sr.BaseStream.CanRead)
                {
                    _linha = _sr.ReadLine();

                    if (_linha == null)
                    {
                        break;
                    }

                    // The first pass collects the 20-character title field from every T segment
                    // whose code is in Arquivos.CodigosMovimentoBaixa().
                    if (TextoHelper.Substring(_linha, 13, 1) == "T" && Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(_linha, 15, 2)))
                    {
                        _numeroNotaFiscal = TextoHelper.Substring(_linha, 37, 20).Trim();
                        _nossoNumeros.Add(_numeroNotaFiscal);
                        _numeroNotaFiscal = string.Empty;
                    }
                }
            }

            using (StreamReader _sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (_sr.BaseStream.CanRead)
                {
                    _linha = _sr.ReadLine();

                    if (_linha == null)
                    {
                        break;
                    }

                    // A header line, marked by '0' at offset 7, supplies the fallback date for U
                    // segments without one.
                    if (TextoHelper.Substring(_linha, 7, 1) == "0")
                    {
                        string dtVencimento = TextoHelper.Substring(_linha, 143, 2) + "/" + TextoHelper.Substring(_linha, 145, 2) + "/" + TextoHelper.Substring(_linha, 147, 4);
                        if (dtVencimento != "00/00/0000" && dtVencimento != "  /  /    ")
                            _dtArquivo = dtVencimento;
                        else
                            _dtArquivo = string.Empty;
                    }

                    _codTipoRetorno = TextoHelper.Substring(_linha, 15, 2);

                    if (TextoHelper.Substring(_linha, 13, 1) == "T")
                    {
                        _numeroNotaFiscal = TextoHelper.Substring(_linha, 37, 20).Trim();

                        // Kept titles store their number and raw T tariff. Excluded ones set
                        // _liquidacaoTitulo so the following U segment adds nothing and emits
                        // nothing.
                        if (!_nossoNumeros.Contains(_numeroNotaFiscal) || _codTipoRetorno == "28")
                        {
                            _nossoNumero = TextoHelper.Substring(_linha, 58, 15).Trim();
                            _tarifaTitulo = TextoHelper.Substring(_linha, 198, 15).Decimal();
                            _liquidacaoTitulo = false;
                        }
                        else
                        {
                            _liquidacaoTitulo = true;
                        }
                    }
                    else
                    {
                        if (TextoHelper.Substring(_linha, 13, 1) == "U")
                        {
                            if (!_liquidacaoTitulo)
                            {
                                string dtVencimento = TextoHelper.Substring(_linha, 137, 2) + "/" + TextoHelper.Substring(_linha, 139, 2) + "/" + TextoHelper.Substring(_linha, 141, 4);
                                if (dtVencimento != "00/00/0000" && dtVencimento != "  /  /    ")
                                    _dtVencimento = dtVencimento;
                                else
                                    _dtVencimento = string.Empty;
                                // Fallback chain: the U date, then the header date, then today.
                                if (_dtVencimento == "") _dtVencimento = _dtArquivo;
                                if (_dtVencimento == "") _dtVencimento = DateTime.Now.ToString("dd/MM/yyyy");
                                // Sums stay raw until emission, e.g. 250 + 100 = 350 becomes 3.50.
                                _tarifaTitulo += TextoHelper.Substring(_linha, 107, 15).Decimal();
                            }
                        }

                        // Checked on every non-T line, so the first non-T line after a kept T with
                        // a nonzero sum emits the entry.
                        if (_tarifaTitulo == 0 || _liquidacaoTitulo)
                        {
                            continue;
                        }

                        _tarifaTitulo = _tarifaTitulo / 100;

                        _Retorno.Add(new MV_Titulos()
                            {
                                Tarifa = true,
                                Numero = _nossoNumero,
                                NossoNumero = _numeroNotaFiscal,
                                ValorTarifa = _tarifaTitulo,
                                DataTarifa = _dtVencimento.Date()
                            });

                        // Reset after emission so later non-T lines of the same title do not emit
                        // it again.
                        _numeroNotaFiscal = string.Empty;
                        _nossoNumero = string.Empty;
                        _tarifaTitulo = 0;
                    }
                }
            }
            return _Retorno;
        }

        /// <summary>
        /// Maps the two-character movement code to a label, and unknown codes give an empty string.
        /// It is called only from the liquidation branch, so it sees only codes from the
        /// liquidation set.
        /// </summary>
        private string RetornaTipoRetorno(string codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case "06": return "Liquidacao";
                case "09": return "Baixa";
                case "25": return "Protestado e Baixado";
                case "17": return "Liquidação após baixa ou liquidação título não registrado";
                case "AC": return "Situação do Título – Cartório";
            }

            return string.Empty;
        }
        #endregion
    }
}
