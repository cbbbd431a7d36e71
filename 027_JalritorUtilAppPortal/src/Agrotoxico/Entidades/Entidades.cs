/*
 * Data classes that the Agrotoxico clients fill from JSON. TipoAplicacao, UnidadeMedida and
 * Diagnostico each carry a list of integration entries. The MV_ classes are flat rows of codes and
 * text. Produto is the tree returned by Receitas.Buscar: it nests recipes, each referencing a
 * Cultura, a TipoAplicacao and per-diagnosis dosages with their units. Only UnidadeMedida and
 * ProdutoReceita create their lists in a constructor; the other list properties start null.
 */
using System.Collections.Generic;

namespace Jalritor.Util.AppPortal.Agrotoxico.Entidades
{
    public class TipoAplicacao
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }

        /// <summary>
        /// Starts null, since this class has no constructor that creates it.
        /// </summary>
        public List<TipoAplicacaoIntegracao> TipoAplicacaoIntegracoes { get; set; }
    }

    public class CulturaIntegracao
    {
        public int TipoIntegracao { get; set; }
        /// <summary>
        /// An int here, whereas DiagnosticoIntegracao declares CodigoIntegracao as a string.
        /// </summary>
        public int CodigoIntegracao { get; set; }
        public string Descricao { get; set; }
    }

    public class TipoAplicacaoIntegracao
    {
        public int TipoIntegracao { get; set; }
        public int CodigoIntegracao { get; set; }
        public string Descricao { get; set; }
    }

    public class UnidadeMedida
    {
        /// <summary>
        /// Creating the list here means a new instance has an empty, non-null
        /// UnidadeMedidaIntegracoes until something assigns another one.
        /// </summary>
        public UnidadeMedida()
        {
            this.UnidadeMedidaIntegracoes = new List<UnidadeMedidaIntegracao>();
        }

        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int TipoUnidade { get; set; }
        public List<UnidadeMedidaIntegracao> UnidadeMedidaIntegracoes { get; set; }
    }

    public class Diagnostico
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string NomeComum { get; set; }
        public List<DiagnosticoIntegracao> DiagnosticoIntegracoes { get; set; }
    }

    public class MV_ProdutoCultura
    {
        public int Cod { get; set; }
        public int CodProduto { get; set; }
        public string Produto { get; set; }
        public string Mapa { get; set; }
        /// <summary>
        /// Cultura and TipoAplicacao are plain strings in this row, not the Cultura and
        /// TipoAplicacao objects that ProdutoReceita holds.
        /// </summary>
        public string Cultura { get; set; }
        public string TipoAplicacao { get; set; }
    }

    public class MV_Produto
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string PrincipioAtivo { get; set; }
        public string Mapa { get; set; }
        public string UnidadeVenda { get; set; }
    }

    public class Produto
    {

        public int Cod { get; set; }
        public string Mapa { get; set; }
        public string PrincipioAtivo { get; set; }
        public int TipoImpressaoTermoDefensivo { get; set; }

        public string NumeroONU { get; set; }
        public string DescricaoOnu { get; set; }
        public string ClassificacaoToxicologica { get; set; }
        public string ClasseRisco { get; set; }
        public string SubClasse { get; set; }
        public string GrupoEmbalagens { get; set; }
        public int QuantidadeEmbalagensLimitada { get; set; }
        public string Complemento { get; set; }

        public ProdutoFichaEmergencia FichaEmergencia { get; set; }
        /// <summary>
        /// No constructor creates this list, so it is null unless assigned.
        /// </summary>
        public List<ProdutoReceita> Receitas { get; set; }
    }

    public class ProdutoReceita
    {

        public ProdutoReceita()
        {
            this.Diagnosticos = new List<ProdutoReceitaDiagnostico>();
        }

        public int Cod { get; set; }
        public bool Ativo { get; set; }

        public Cultura Cultura { get; set; }
        public TipoAplicacao TipoAplicacao { get; set; }

        public string IntervaloSeguranca { get; set; }
        public string Toxidade { get; set; }
        public string Fitoxidade { get; set; }
        public string Formulacao { get; set; }
        public string Concentracao { get; set; }
        public string Epoca { get; set; }
        public string ModalidadeAplicacao { get; set; }
        public string Orientacao { get; set; }
        public string Observacoes { get; set; }
        /// <summary>
        /// Declared decimal, like Dosagem, so values keep exact decimal digits instead of binary
        /// floating-point approximations.
        /// </summary>
        public decimal ConversorDose { get; set; }
        public List<ProdutoReceitaDiagnostico> Diagnosticos { get; set; }
    }

    public class ProdutoReceitaDiagnostico
    {
        public int Cod { get; set; }
        public decimal Dosagem { get; set; }
        public string Epoca { get; set; }
        public Diagnostico Diagnostico { get; set; }
        /// <summary>
        /// Two separate units, one for the dosage and one for the area to treat, each a full
        /// UnidadeMedida with its own integration list.
        /// </summary>
        public UnidadeMedida UnidadeMedidaDosagem { get; set; }
        public UnidadeMedida UnidadeMedidaAreaTratar { get; set; }
    }
}
