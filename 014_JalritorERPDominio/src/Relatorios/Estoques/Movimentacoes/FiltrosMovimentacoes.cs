/*
 * Holds the choices for a stock-movement report as one serializable object. Most filters come as a
 * list of integer codes plus a matching list of display names, and some are single values instead.
 * A nullable date range, boolean switches for optional criteria, summary sections, extra printed
 * columns and ordering options complete it. The class only stores values and does not validate or
 * combine them.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CentrosCusto.Entidades;
using Jalritor.Util;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    /// <summary>
    /// The attribute marks the type for runtime serialization, which also requires the types of its
    /// members to be serializable.
    /// </summary>
    [Serializable]
    public class FiltrosMovimentacoes
    {
        /// <summary>
        /// Only ListaEstados starts as an empty list; every other list property stays null until
        /// assigned, so readers must check for null before iterating.
        /// </summary>
        public FiltrosMovimentacoes()
        {
            ListaEstados = new List<string>();
        }

        /// <summary>
        /// Codes and display names are held in separate lists, and nothing here keeps them aligned
        /// or of equal length.
        /// </summary>
        public List<int> CodEmpresas { get; set; }
        public List<string> Empresas { get; set; }

        public List<int> CodClientes { get; set; }

        public List<string> Clientes { get; set; }

        /// <summary>
        /// Unlike most filters this is a single code, not a list, and it defaults to 0 when left
        /// unset.
        /// </summary>
        public int CodClientesInscricoes { get; set; }

        public string ClientesInscricoes { get; set; }

        public List<int> CodPlanoContas { get; set; }
        public List<string> PlanoContas { get; set; }

        public List<string> ListaEstados { get; set; }
        public List<int> CodCidades { get; set; }
        public List<string> Cidades { get; set; }

        public List<int> CodTipologia { get; set; }

        public List<string> Tipologia { get; set; }

        public List<int> CodClientesAtividades { get; set; }

        public List<string> ClientesAtividades { get; set; }

        /// <summary>
        /// Single code with its description, defaulting to 0 and null respectively.
        /// </summary>
        public int CodCategorias { get; set; }

        public string Categorias { get; set; }

        public int CodAplicacao { get; set; }

        public List<int> CodProdutosGrupos { get; set; }

        public List<string> ProdutosGrupos { get; set; }

        public List<int> CodProdutos { get; set; }

        public List<string> Produtos { get; set; }

        public List<int> CodProdutosMarcas { get; set; }

        public List<string> ProdutosMarcas { get; set; }

        public string Lote { get; set; }
        public int CodCulturas { get; set; }
        public string Culturas { get; set; }
        public List<int> CodCondicoesPagamentos { get; set; }
        public List<string> CondicoesPagamentos { get; set; }
        public List<int> CodFuncionarios { get; set; }
        public List<string> Funcionarios { get; set; }

        public List<int> CodFuncionariosAuxiliar { get; set; }
        public List<int> CodGerentes { get; set; }
        public List<string> Gerentes { get; set; }
        public List<string> FuncionariosAuxiliar { get; set; }
        public string ObservacoesNF { get; set; }

        /// <summary>
        /// Cost centres are kept as entity objects rather than codes, with DescricaoCentrosCusto
        /// holding their text separately.
        /// </summary>
        public List<MV_CentrosCusto> CentrosCusto { get; set; }
        public string DescricaoCentrosCusto { get; set; }

        /// <summary>
        /// Both ends are nullable so either side of the range can be left open; no check enforces
        /// DataInicial not being after DataFinal.
        /// </summary>
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }

        public string Especie { get; set; }

        public string Serie { get; set; }

        public List<string> CFOP { get; set; }

        public List<long> NumeroNF { get; set; }

        public string CST { get; set; }

        public string CSTDescricao { get; set; }

        /// <summary>
        /// A bool or byte value cannot express "no filter", so this flag says whether PisCofins
        /// applies at all; PisCofins defaults to 0.
        /// </summary>
        public bool FiltrarPisCofins { get; set; }

        public byte PisCofins { get; set; }

        public string PisCofinsDescricao { get; set; }

        /// <summary>
        /// The same pairing applies here: TipoNota is relevant only when FiltrarTipoNota is true,
        /// since false is also its default.
        /// </summary>
        public bool FiltrarTipoNota { get; set; }
        public bool TipoNota { get; set; }

        public string TipoNotaDescricao { get; set; }

        public string Situacao { get; set; }

        public string SituacaoDescricao { get; set; }

        public string EmissaoPropria { get; set; }

        /// <summary>
        /// TipoPessoa and Associado each depend on their Filtrar flag in the same way.
        /// </summary>
        public bool FiltrarTipoPessoa { get; set; }
        public bool TipoPessoa { get; set; }

        public bool FiltrarAssociado { get; set; }
        public bool Associado { get; set; }

        public int CodTerminal { get; set; }

        /// <summary>
        /// Integer fields such as CodTerminal and Safra default to 0 when not set.
        /// </summary>
        public int Safra { get; set; }

        public List<int> CodTransportadores { get; set; }

        public List<string> Transportadores { get; set; }

        public List<int> CodFornecedores { get; set; }

        public List<string> Fornecedores { get; set; }

        public List<int> CodNaturezaOperacao { get; set; }

        public List<string> NaturezaOperacao { get; set; }

        public int CodClientesEnderecos { get; set; }
        public string ClientesEnderecos { get; set; }

        /// <summary>
        /// Enum properties default to the enum's zero value when not assigned.
        /// </summary>
        public ModoImpressao ModoImpressao { get; set; }

        public string Analise { get; set; }

        public bool DataHora { get; set; }

        public TipoAnalise TipoAnalise { get; set; }

        /// <summary>
        /// Each Resumo flag switches one summary section independently, and all are false by
        /// default.
        /// </summary>
        public bool ResumoNaturezas { get; set; }

        public bool ResumoProdutos { get; set; }

        public bool ResumoVendedores { get; set; }

        public bool ResumoClientesSemVenda { get; set; }

        public bool ResumoGrades { get; set; }

        public bool ResumoTabelaPreco { get; set; }

        public bool ResumoCentrosCusto { get; set; }
        public bool ResumoCategoriaProdutos { get; set; }

        public bool ResumoGrupoSimilaridade { get; set; }

        public bool ResumoMarcas { get; set; }

        public bool ResumoGrupos { get; set; }

        public bool ResumoCondicoesPagamento { get; set; }

        /// <summary>
        /// The Mostrar flags add optional details to the output and also default to false.
        /// </summary>
        public bool MostrarMensagem { get; set; }

        public bool MostrarMotivoCancelamento { get; set; }

        public bool MostrarEnderecoCliente { get; set; }

        public bool MostrarTelefoneCliente { get; set; }

        public bool MostrarFormasPagamento { get; set; }

        public bool MostrarCondicoesPagamentos { get; set; }

        public bool MostrarLotesGrades { get; set; }

        public bool MostrarClientesRelacionadosCanal { get; set; }
        public bool ImprimirFiltrosUtilizados { get; set; }
        public bool MostrarCategorias { get; set; }
        public bool MostrarGrupoSimilaridade { get; set; }

        public string GrupoSimilaridade { get; set; }

        public bool MostrarCentrosCusto { get; set; }

        /// <summary>
        /// Ordem is free text, while ordering of the grade summary uses the separate
        /// OrdemResumoGrades enum.
        /// </summary>
        public string Ordem { get; set; }

        public OrdemResumoGrades OrdemResumoGrades { get; set; }
    }
}
