/*
 * Inserts a financial title built from an MV_Titulos, together with its cost centers, into the
 * given context. Gravar assigns a code when the model has none, copies every field onto a fresh
 * TAB_FinanceiroTitulos, validates it for inclusion and adds it. It then writes each cost center
 * through GravarTitulosCentrosCusto on the same context without saving. One SaveChanges at the
 * end, made only when persisteEntidade is true, commits the title and its cost centers together;
 * with false the caller must save.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Titulos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCentrosCusto;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Titulos
{
    public class GravarTitulos
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A null context makes the class create its own; otherwise all writes, including the
        /// cost-center writes, go to the caller's context.
        /// </summary>
        public GravarTitulos(DataBaseEntities db)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Always adds a new entity and never updates an existing one, so a nonzero Cod is inserted
        /// as given. Returns the tracked entity, whose Cod is the key used.
        /// </summary>
        public TAB_FinanceiroTitulos Gravar(MV_Titulos mvTitulos, bool persisteEntidade = true)
        {
            try
            {
                // The repository shares _db, so the next-code lookup sees the same context the
                // title is added to.
                var repositorio = new RepositorioEF<TAB_FinanceiroTitulos> { Context = _db };
                var titulo = new TAB_FinanceiroTitulos();

                // Only a Cod of 0 triggers numbering. For example, a model with Cod 0 gets the
                // GetNext result, which is stored back in mvTitulos.Cod and then on the entity.
                if (mvTitulos.Cod == 0)
                {
                    mvTitulos.Cod = repositorio.GetNext(x => x.Cod);
                }

                // Straight one-to-one copy with no defaults or conversions, so fields left null or
                // 0 on the model arrive the same way in the entity.
                titulo.Cod = mvTitulos.Cod;
                titulo.Tipo = mvTitulos.Tipo;
                titulo.CodClientes = mvTitulos.CodClientes;
                titulo.CodEmpresas = mvTitulos.CodEmpresas;
                titulo.Numero = mvTitulos.Numero;
                titulo.Sequencia = mvTitulos.Sequencia;
                titulo.CodFinanceiroTipoDocumentos = mvTitulos.CodFinanceiroTipoDocumentos;
                titulo.DataEmissao = mvTitulos.DataEmissao;
                titulo.DataProgramacao = mvTitulos.DataProgramacao;
                titulo.DataVencimento = mvTitulos.DataVencimento;
                titulo.DataPagamento = mvTitulos.DataPagamento;
                titulo.EmailRecebido = mvTitulos.EmailRecebido;
                titulo.EmailEnviado = mvTitulos.EmailEnviado;
                titulo.Valor = mvTitulos.Valor;
                titulo.ValorPago = mvTitulos.ValorPago;
                titulo.CodFinanceiroTitulosSituacao = mvTitulos.CodFinanceiroTitulosSituacao;
                titulo.CodBandeirasCartao = mvTitulos.CodBandeirasCartao;
                titulo.NumeroControleOrigem = mvTitulos.NumeroControleOrigem;
                titulo.CodFinanceiroAdiantamentos = mvTitulos.CodFinanceiroAdiantamentos;
                titulo.CodVendedores = mvTitulos.CodVendedores;
                titulo.CodNotas = mvTitulos.CodNotas;
                titulo.CodConhecimentosTransporte = mvTitulos.CodConhecimentosTransporte;
                titulo.CodConhecimentosTransporteOS = mvTitulos.CodConhecimentosTransporteOS;
                titulo.DataAlteracao = mvTitulos.DataAlteracao;
                titulo.DataCriacao = mvTitulos.DataCriacao;
                titulo.IDTransacaoCartao = mvTitulos.IDTransacaoCartao;
                titulo.NSUCartao = mvTitulos.NSUCartao;
                titulo.TipoCartao = mvTitulos.TipoCartao;
                titulo.ParcelaCartao = mvTitulos.ParcelaCartao;
                titulo.TotalParcelasCartao = mvTitulos.TotalParcelasCartao;
                titulo.ValorTaxaCartao = mvTitulos.ValorTaxaCartao;
                titulo.CodPlanoContasTaxaCartao = mvTitulos.CodPlanoContasTaxaCartao;
                titulo.CodBancos = mvTitulos.CodBancos;
                titulo.NossoNumero = mvTitulos.NossoNumero;
                titulo.Taxa = mvTitulos.Taxa;
                titulo.TaxaBancaria = mvTitulos.TaxaBancaria;
                titulo.DescontoPontualidadePercentual = mvTitulos.DescontoPontualidadePercentual;
                titulo.DescontoPontualidadeValor = mvTitulos.DescontoPontualidadeValor;
                titulo.DescontoAntecipacao = mvTitulos.DescontoAntecipacao;
                titulo.DescontoPontualidade = mvTitulos.DescontoPontualidade;
                titulo.CodVendedoresAuxiliar = mvTitulos.CodVendedoresAuxiliar;
                titulo.ComissaoVendedor = mvTitulos.ComissaoVendedor;
                titulo.ComissaoVendedorAuxiliar = mvTitulos.ComissaoVendedorAuxiliar;
                titulo.CodHistoricos = mvTitulos.CodHistoricos;
                titulo.ObservacaoHistorico = mvTitulos.ObservacaoHistorico;
                titulo.FormaPagamento = mvTitulos.FormaPagamento;
                titulo.CodUsuarios = mvTitulos.CodUsuarios;
                titulo.CodUsuariosCriacao = mvTitulos.CodUsuariosCriacao;
                titulo.CodPlanoContas = mvTitulos.CodPlanoContas;
                titulo.Registro = mvTitulos.Registro;
                titulo.Boleto = mvTitulos.Boleto;
                titulo.Adiantamento = mvTitulos.Adiantamento;
                titulo.LinhaDigitavel = mvTitulos.LinhaDigitavel;
                titulo.DebitoConta = mvTitulos.DebitoConta;
                titulo.DCAgencia = mvTitulos.DCAgencia;
                titulo.DCCOnta = mvTitulos.DCCOnta;
                titulo.CodNaturezaOperacao = mvTitulos.CodNaturezaOperacao;
                titulo.CodContratosGraosCPR = mvTitulos.CodContratosGraosCPR;
                titulo.CodContratosGraosCPRBaixas = mvTitulos.CodContratosGraosCPRBaixas;
                titulo.CodContratosGraos = mvTitulos.CodContratosGraos;
                titulo.ArquivoBoletoPDF = mvTitulos.ArquivoBoletoPDF;
                titulo.TipoDocumentoLivroCaixaDigitalProdutorRural = mvTitulos.TipoDocumentoLivroCaixaDigitalProdutorRural;
                titulo.EnviadoBanco = mvTitulos.EnviadoBanco;
                titulo.MensagemErroEnvioEmail = mvTitulos.MensagemErroEnvioEmail;
                titulo.CodigoBarras = mvTitulos.CodigoBarras;

                // Validation runs before Add, so a rule failure throws while the context still
                // holds no new title.
                titulo.Validar(Util.TipoDeValidacao.Incluir, _db);

                _db.TAB_FinanceiroTitulos.Add(titulo);

                // A null list skips cost centers entirely, and an empty list does the same by
                // looping zero times.
                if (mvTitulos.TitulosCentrosCusto != null)
                {
                    foreach (var tituloCentroCusto in mvTitulos.TitulosCentrosCusto)
                    {
                        tituloCentroCusto.CodFinanceiroTitulos = titulo.Cod; //Atualiza código do título em cada centro de custo antes de gravar
                        // Passing false keeps each cost center unsaved, so they are committed only
                        // by the final SaveChanges; the returned code is not used here.
                        var codigoTituloCentroCusto = new GravarTitulosCentrosCusto(_db).Gravar(tituloCentroCusto, false);
                    }
                }

                // Defaults to true; callers batching several writes pass false and save
                // themselves.
                if (persisteEntidade)
                    _db.SaveChanges();

                return titulo;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule exceptions are caught, and they are rethrown as a new
                // RegraDeNegocioException with the same message and the original as inner
                // exception. Any other exception passes through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
