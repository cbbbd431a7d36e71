/*
 * Holds the coded values of the DIME declaration as enums nested in EnumeradosDIME, each member
 * pairing a fixed number with display text in a System.ComponentModel Description attribute. Apart
 * from Guia, every member has an explicit value, so the number and not the declaration order is
 * the code, and renumbering a member changes what any stored int means. Several enums share names
 * with classes in the Entidades namespace and with DadosEmpresa properties, whose fields are plain
 * int or decimal, so any exchange with them needs an explicit cast.
 */
using System.ComponentModel;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.DIME
{
    /// <summary>
    /// Serves only as a container, so each enum is referred to as EnumeradosDIME.Name, which keeps
    /// it apart from the entity class of the same name.
    /// </summary>
    public class EnumeradosDIME
    {
        /// <summary>
        /// Codes are 1, 2 and 4, with no 3 and no 0; casting 3, or taking default(TipoDeclaracao),
        /// gives a value that Enum.IsDefined rejects and that has no Description.
        /// </summary>
        public enum TipoDeclaracao
        {
            [Description("Normal")]
            Normal = 1,

            [Description("Encerramento de Atividades")]
            EncerramentoAtividades = 2,

            [Description("Enquadramento no Simples Nacional")]
            EnquadramentoSimplesNacional = 4

        }

        /// <summary>
        /// Only 2 and 9 are defined, so every other int, including the default 0, falls outside the
        /// enum.
        /// </summary>
        public enum RegimeApuracao
        {
            [Description("Normal")]
            Normal = 2,

            [Description("Produtor Primário")]
            ProdutorPrimario = 9
        }

        /// <summary>
        /// Consecutive codes 1 to 3, and 0 is again undefined.
        /// </summary>
        public enum ApuracaoConsolidada
        {
            [Description("Não é apuração consolidada")]
            Nao = 1,

            [Description("É estabelecimento consolidador")]
            EstabelecimentoConsolidador = 2,

            [Description("É estabelecimento consolidado")]
            EstabelecimentoConsolidado = 3
        }

        /// <summary>
        /// With no explicit values, Inicial is 0 and AutorizacaoEspecial is 4, so Inicial is the
        /// default, and inserting or reordering members shifts every later number; without
        /// Description attributes only the member names can serve as text.
        /// </summary>
        public enum Guia
        {
            Inicial,
            Declaracao,
            Inventario,
            Contabil,
            AutorizacaoEspecial
        }

        /// <summary>
        /// Codes 1 to 3, where 1 means yes and 2 means no, unlike a bool.
        /// </summary>
        public enum SubstitutoTributario
        {
            [Description("Sim")]
            Sim = 1,

            [Description("Não")]
            Nao = 2,

            [Description("Substituído solidário")]
            SubstituidoSolidario = 3
        }

        /// <summary>
        /// Codes 1 to 5; the first identifier contains the letter ã and must be typed exactly so.
        /// </summary>
        public enum TransferenciaCreditos
        {
            [Description("Não apurou ou reservou nem recebeu créditos")]
            NãoApurouRecebeuCreditos = 1,

            [Description("Apurou ou reservou créditos")]
            ApurouReservouCreditos = 2,

            [Description("Recebeu créditos")]
            RecebeuCreditos = 3,

            [Description("Apurou ou reservou e recebeu créditos")]
            ApurouReservouRecebeuCreditos = 4,

            [Description("Apuração e reserva crédito sistema cooperativo agropecuário")]
            ApuracaoReservaCreditoSistemaCooperativoAgropecuario = 5
        }

        /// <summary>
        /// Entry codes run from 10 to 54 in steps of 10, plus 53 and 54 for the retained tax pair.
        /// </summary>
        public enum ResumoValoresFiscaisEntrada
        {
            [Description("Valor Contabil")]
            ValorContabil = 10,

            [Description("Base de Cálculo")]
            BaseCalculo = 20,

            [Description("Imposto Créditado")]
            ImpostoCreditado = 30,

            [Description("Valor Isentas")]
            ValorIsentas = 40,

            [Description("Valor Outras")]
            ValorOutras = 50,

            [Description("Base Cálculo Imposto Retido")]
            BaseCalculoImpostoRetido = 53,

            [Description("Valor Imposto Retido")]
            ValorImpostoRetido = 54
        }

        /// <summary>
        /// Each exit code is its entry counterpart plus 50, for example 10 to 60 and 54 to 104, so
        /// the two ranges never overlap.
        /// </summary>
        public enum ResumoValoresFiscaisSaida
        {
            [Description("Valor Contábil")]
            ValorContabil = 60,

            [Description("Base de Cálculo")]
            BaseCalculo = 70,

            [Description("Imposto Debitado")]
            ImpostoDebitado = 80,

            [Description("Valor Isentas")]
            ValorIsentas = 90,

            [Description("Valor Outras")]
            ValorOutras = 100,

            [Description("Base Cálculo Imposto Retido")]
            BaseCalculoImpostoRetido = 103,

            [Description("Valor Imposto Retido")]
            ValorImpostoRetido = 104
        }

        /// <summary>
        /// Debits and credits both use 10 and 990, so a bare int cannot tell which enum it came
        /// from and the enum type must travel with it.
        /// </summary>
        public enum ApuracaoDebito
        {
            [Description("Débitos pelas Saídas")]
            DebitosSaidas = 10,

            [Description("Débitos Difal Material Uso Consumo")]
            DebitosDifalUsoConsumo = 30,

            [Description("Sub Total de Débitos")]
            SubTotalDebitos = 990
        }

        /// <summary>
        /// The credit lines sit at 20 and 40 between the debit ones at 10 and 30, and both
        /// subtotals close at 990.
        /// </summary>
        public enum ApuracaoCredito
        {
            [Description("Saldo Credor Mês Anterior")]
            SaldoCredorMesAnterior = 10,

            [Description("Créditos pelas Entradas")]
            CreditosEntradas = 20,

            [Description("Créditos Difal Material Uso Consumo")]
            CreditosDifalUsoConsumo = 40,

            [Description("Subtotal de Créditos")]
            SubTotalCreditos = 990
        }

        /// <summary>
        /// Members are declared out of numeric order, and Enum.GetValues sorts by value, so listing
        /// them gives 10, 40, 50, 75, 80, 140, 190, 998, 999, and ImpostoRecolher, declared sixth,
        /// comes last.
        /// </summary>
        public enum CalculoImposto
        {
            [Description("(+) Subtotal de Débitos")]
            SubTotalDebito = 10,

            [Description("Total de Débitos")]
            TotalDebitos = 40,

            [Description("(+) Subtotal de Créditos")]
            SubTotalCreditos = 50,

            [Description("(+) Créditos Declarados no DCIP")]
            CreditosDCIP = 75,

            [Description("Total de Créditos")]
            TotalCreditos = 80,

            /// <summary>
            /// 999 and 998 lie far past the other codes, so any code range or loop that stops at
            /// 190 misses these two.
            /// </summary>
            [Description("Imposto a Recolher")]
            ImpostoRecolher = 999,

            [Description("Saldo Credor")]
            SaldoCredor = 140,

            [Description("Saldo Mês Seguinte")]
            SaldoMesSeguinte = 998,

            [Description("Saldo Credor Relativo a Outros Créditos")]
            SaldoCredorOutrosCreditos = 190
        }

        /// <summary>
        /// This enum has the same name as the Entidades class, so a file that imports both
        /// namespaces has to qualify it. A positive outcome ends in 0 and its negative twin is the
        /// next code ending in 1, as with 330 and 331, while the final pair runs the other way,
        /// with 398 for loss and 399 for profit.
        /// </summary>
        public enum DemonstracaoResultado
        {
            //Bruto

            [Description("(+) Receita bruta vendas/serviços")]
            ReceitaBrutaVendasServicos = 310,

            [Description("(-) Deduções da receita bruta")]
            DeducoesReceitaBruta = 311,

            /// <summary>
            /// The identifier contains the letter ç and must be written exactly so.
            /// </summary>
            [Description("(=) Receita líquida vendas/serviços")]
            ReceitaLiquidaVendasServiços = 320,

            [Description("(-) Custo da mercadoria ou produtos vendida(os) ou dos serviços prestados")]
            CustoMercadoriaVendidaServicosPrestados = 323,

            [Description("(=) Lucro bruto")]
            LucroBruto = 330,

            [Description("(=) Prejuízo bruto")]
            PrejuizoBruto = 331,

            //Operacional

            [Description("(+) Outras receitas operacionais")]
            OutrasReceitasOperacionais = 333,

            [Description("(-) Despesas operacionais")]
            DespesasOperacionais = 335,

            [Description("(=) Lucro operacional")]
            LucroOperacional = 340,

            [Description(" (=) Prejuízo operacional")]
            PrejuizoOperacional = 341,

            //Não operacional

            [Description(" (+) Receitas não operacionais")]
            ReceitasNaoOperacionais = 343,

            [Description("(-) Despesas não operacionais")]
            DespesasNaoOperacionais = 345,

            //IR e Contribuição Social

            [Description("(=) Resultado antes do I.R. e da contribuição social")]
            ResultadoAntesIRContribuicaoSocial = 350,

            [Description("(=) Resultado negativo antes do I.R. e da contribuição social")]
            ResultadoNegativoAntesIRContribuicaoSocial = 351,

            [Description("(-) Provisão para o IR e para a contribuição social")]
            ProvisaoIRContribuicaoSocial = 354,

            [Description("(=) Resultado após o I.R. e a contribuição social")]
            ResultadoAposIRContribuicaoSocial = 360,

            [Description(" (=) Resultado negativo após o I.R. e a contribuição social")]
            ResultadoNegativoAposIRContribuicaoSocial = 361,

            [Description("(-) Participações e contribuições ")]
            ParticipacoesContribuicoes = 363,

            //Prejuízo e Lucro do Exercício

            [Description("(=) Prejuízo do exercício")]
            PrejuizoExercicio = 398,

            [Description("(=) Lucro do exercício")]
            LucroExercicio = 399
        }

        /// <summary>
        /// Three codes in steps of 10: opening stock, closing stock and gross revenue.
        /// </summary>
        public enum InventarioReceitaBruta
        {
            [Description("Estoque no início do exercício")]
            EstoqueInicioExercicio = 10,

            [Description("Estoque no fim do exercício")]
            EstoqueFimExercicio = 20,

            [Description("Receita bruta de vendas e serviços")]
            ReceitaBruta = 30
        }

        /// <summary>
        /// A description starting with (=) marks a group line at 110, 130 and 150, with its (+)
        /// lines following in the same range of ten to forty codes, and 199 is the grand total.
        /// </summary>
        public enum Ativo
        {
            [Description("(=) Circulante")]
            Circulante = 110,

            [Description("(+) Disponibilidades")]
            Disponibilidades = 111,

            [Description("(+) Contas a receber do circulante")]
            ContasReceberCirculante = 113,

            [Description("(+) Estoque de mercadorias e matéria-prima")]
            EstoqueMercadoriasMateriaPrima = 121,

            [Description("(+) Outros estoques")]
            OutroEstoques = 123,

            [Description("(+) Outras contas do ativo circulante")]
            OutrasContasAtivoCirculante = 128,

            [Description("(=) Realizável a longo prazo")]
            RealizavelLongoPrazo = 130,

            [Description("(+) Contas a receber do realizável")]
            ContasReceberRealizavel = 131,

            [Description("(+) Outras contas do realizável")]
            OutrasContasRealizavel = 148,

            [Description("(=) Permanente")]
            Permanente = 150,

            [Description("(+) Investimentos")]
            Investimentos = 151,

            [Description("(+) Imobilizado(líquido)")]
            ImobilizadoLiquido = 155,

            [Description("(+) Diferido(líquido)")]
            DiferidoLiquido = 157,

            [Description("(+) Intangível")]
            Intangivel = 159,

            [Description("(=) Total geral do ativo")]
            TotalGeralAtivo = 199
        }

        /// <summary>
        /// 230 and 240 are group lines with no (+) lines under them, 279 alone carries a (-)
        /// prefix, and 299 is the grand total.
        /// </summary>
        public enum Passivo
        {
            [Description("(=) Circulante")]
            Circulante = 210,

            [Description("(+) Fornecedores")]
            Fornecedores = 211,

            [Description("(+) Empréstimos e financiamentos")]
            EmprestimosFinanciamentos = 213,

            [Description("(+) Outras contas do passivo circulante")]
            OutrasContasPassivoCirculante = 215,

            [Description("(=) Exigível a longo prazo")]
            ExigivelLongoPrazo = 230,

            [Description("(=) Resultados de exercícios futuros")]
            ResultadosExerciciosFuturos = 240,

            [Description("(=) Passivo a Descoberto")]
            PassivoDescoberto = 269,

            [Description("(=) Patrimônio líquido")]
            PatrimonioLiquido = 270,

            [Description("(+) Capital social")]
            CapitalSocial = 271,

            [Description("(+) Outras contas do patrimônio líquido")]
            OutrasContasPatrimonioLiquido = 278,

            [Description("(-) Outras contas do patrimônio líquido (de valor negativo)")]
            OutrasContasPatrimonioLiquidoNegativo = 279,

            [Description("(=) Total geral do passivo")]
            TotalGeralPassivo = 299
        }

        /// <summary>
        /// Detail codes run from 411 to 498 in groups of ten, and 499 is the total.
        /// </summary>
        public enum DetalhamentoDespesa
        {
            [Description("(+) Pró-labore")]
            ProLabore = 411,

            [Description("(+) Comissões, salários, ordenados")]
            ComissoesSalariosOrdenados = 412,

            [Description("(+) Encargos sociais")]
            EncargosSociais = 421,

            [Description("(+) Tributos federais")]
            TributosFederais = 422,

            [Description("(+) Tributos estaduais")]
            TributosEstaduais = 423,

            [Description("(+) Tributos municipais")]
            TributosMunicipais = 424,

            [Description("(+) Combustíveis e lubrificantes")]
            CombustiveisLubrificantes = 431,

            [Description("(+) Água e telefone")]
            AguaTelefone = 432,

            [Description("(+) Energia elétrica")]
            EnergiaEletrica = 433,

            [Description("(+) Aluguéis")]
            Alugueis = 441,

            [Description("(+) Seguros")]
            Seguros = 442,

            [Description("(+) Fretes e carretos")]
            FretesCarretos = 443,

            [Description("(+) Serviços profissionais")]
            ServicosOrofissionais = 451,

            [Description("(+) Despesas financeiras")]
            DespesasFinanceiras = 461,

            [Description("(+) Outras despesas")]
            OutrasDespesas = 498,

            [Description("(=) Total")]
            Total = 499,

        }

        /// <summary>
        /// Codes 1 to 3, where 2 means no and both 1 and 3 mean yes.
        /// </summary>
        public enum EscritaContabil
        {
            [Description("Sim é o estabelecimento principal")]
            SimEstabelecimentoPrincipal = 1,
            [Description("Não")]
            Nao = 2,
            [Description("Sim, dados informados no estabelecimento principal")]
            SimDadosInformadosEstabelecimentoPrincipal = 3,
        }
    }
}
