/*
 * Stores parsed bank-return entries as payment-return rows and records occurrences against
 * financial titles. Gravar removes duplicates, maps and validates each entry, skips entries that
 * fail a business rule, audits the import with counts and saves once. GravarOcorrencias adds
 * occurrence records only for code descriptions not already stored, and saves once at the end if
 * any were added.
 */
using Evvavex.Util;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Pagamento.UtilPagamento;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Retornos.Titulos
{
    /// <summary>
    /// Classe para gravação de objetos
    /// </summary>
    public class GravarTitulos
    {
        /// <summary>
        /// Contexto
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Construtor padrão da classe
        /// </summary>
        /// <param name="db"></param>
        public GravarTitulos(DataBaseEntities db)
        {
            // Without a context argument, a new DataBaseEntities is created for all reads and
            // writes of this instance.
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Gravar registros de retorno de títulos fiscais
        /// </summary>
        /// <param name="titulos"></param>
        /// <param name="origem"></param>
        public void Gravar(List<Retorno> titulos, string origem)
        {
            // An empty list writes nothing, not even an audit entry.
            if (titulos.Any())
            {
                List<TAB_FinanceiroTitulosPagamentosRetornos> registros = new List<TAB_FinanceiroTitulosPagamentosRetornos>();
                TAB_FinanceiroTitulosPagamentosRetornos registro = null;

                // Entries equal in bank, barcode, number, occurrence code, title value and paid
                // value collapse to the first one, so two identical lines in one file become a
                // single record.
                titulos = titulos.GroupBy(tit => new { tit.CodBancos, tit.CodigoBarras, tit.Numero, tit.OcorrenciaCodigoMotivo, tit.ValorTitulo, tit.ValorPago }).Select(g => g.First()).ToList();
                foreach (var titulo in titulos)
                {
                    // Only RegraDeNegocioException is caught, and it drops just this entry. Any
                    // other exception ends the whole call before anything is saved.
                    try
                    {
                        registro = new TAB_FinanceiroTitulosPagamentosRetornos();
                        registro.CodBancos = titulo.CodBancos;
                        registro.CodFinanceiroTitulos = titulo.CodFinanceiroTitulos;
                        registro.CodigoBarras = titulo.CodigoBarras;
                        registro.OcorrenciaCodigoMotivo = titulo.OcorrenciaCodigoMotivo;
                        registro.DataOcorrencia = titulo.DataOcorrencia;
                        registro.DataPagamento = titulo.DataPagamento;
                        registro.DataVencimento = titulo.DataVencimento;
                        registro.IDGuid = titulo.IDGuid;
                        registro.NomeArquivo = titulo.NomeArquivo;
                        registro.Numero = titulo.Numero;
                        registro.NumeroBancoArquivo = titulo.NumeroBancoArquivo;
                        // The return type is stored as the id EnumHelper gives for the enumerated
                        // value.
                        registro.TipoRetorno = EnumHelper.RetornaIdDoEnumerado<TipoRetorno>(titulo.TipoRetorno);
                        registro.ValorPago = titulo.ValorPago;
                        registro.ValorTitulo = titulo.ValorTitulo;

                        registro.Validar(TipoDeValidacao.Incluir, _db);

                        registros.Add(registro);
                    }
                    catch (RegraDeNegocioException) { }
                }

                // If every entry failed validation, no row is added, no audit entry is written and
                // nothing is saved.
                if (registros.Count > 0)
                {
                    _db.TAB_FinanceiroTitulosPagamentosRetornos.AddRange(registros);

                    int quantidadeRegistros = titulos.Count;
                    string naoGravados = string.Empty;
                    // The count is taken after deduplication. With 5 distinct entries and 3 valid
                    // ones, the audit reads "Total Registros: 5, Gravados: 3" plus the note about
                    // fewer rows.
                    if (registros.Count != quantidadeRegistros)
                        naoGravados = " Importado menos registros por já existirem registros iguais para estes títulos importados por outro arquivo.";

                    // The audit names the file, bank and code of the first stored record, falling
                    // back to its IDGuid when the file name is null.
                    new Auditoria(_db).Gravar(Auditoria.Acao.InclusaoImportacaoRetornoPagamento, $"Importou arquivo de retorno de pagamento [{registros[0].NomeArquivo ?? registros[0].IDGuid.ToString()}] de bancos [{registros[0].CodBancos} - {registros[0].TAB_Bancos.Descricao}] - Origem: {origem}, Total Registros: {titulos.Count}, Gravados: {registros.Count}.{naoGravados}", "Arquivo", registros[0].CodBancos.ToString());
                    _db.SaveChanges();
                }
            }
        }

        /// <summary>
        /// Grava as ocorrências de um título no financeiro oriundas de arquivos de retorno
        /// </summary>
        /// <param name="codBancos"></param>
        /// <param name="retornos"></param>
        public void GravarOcorrencias(int codBancos, List<Retorno> retornos)
        {
            bool atualizar = false;
            var ocorrencia = string.Empty;
            TAB_FinanceiroOcorrencias ocorrenciaExiste;
            foreach (var retorno in retornos)
            {
                // Entries without a positive title code are passed over, since each occurrence is
                // tied to a title.
                if (retorno.CodFinanceiroTitulos > 0)
                {
                    foreach (var item in retorno.TiposRetornosDescricoes)
                    {
                        // Each code and description pair becomes text of the form "code -
                        // description", and this text is what gets compared against stored
                        // occurrences.
                        ocorrencia = item.Key + " - " + item.Value;
                        // An existing occurrence must match bank, barcode and text. The date must
                        // also match unless DataOcorrencia is DateTime.MinValue, in which case any
                        // date counts.
                        ocorrenciaExiste = _db.TAB_FinanceiroOcorrencias.Where(oc => oc.CodBancos == codBancos && (retorno.DataOcorrencia != DateTime.MinValue ? retorno.DataOcorrencia == oc.Data: true) && oc.CodigoBarras.Equals(retorno.CodigoBarras) && oc.Ocorrencia.Equals(ocorrencia)).FirstOrDefault();
                        if (ocorrenciaExiste == null)
                        {
                            if (retorno.CodFinanceiroTitulos > 0)
                            {
                                // The new occurrence is handed to GravarFinanceiroOcorrencias with
                                // false as its second argument, and the loop continues with the
                                // next pair.
                                new GravarFinanceiroOcorrencias(_db).Gravar(new MV_FinanceiroOcorrencias
                                {
                                    CodBancos = codBancos,
                                    CodigoBarras = retorno.CodigoBarras,
                                    Data = retorno.DataOcorrencia.ToString().Date(),
                                    Ocorrencia = ocorrencia,
                                    CodFinanceiroTitulos = retorno.CodFinanceiroTitulos,
                                    Editar = false
                                }, false);
                                atualizar = true;
                            }
                        }
                    }
                }
            }

            // atualizar becomes true only when at least one new occurrence was handed on, so a run
            // that finds every occurrence already stored skips SaveChanges.
            if (atualizar)
                _db.SaveChanges();
        }
    }
}
