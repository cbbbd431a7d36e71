/*
 * Supplies a fixed catalogue of 100 routes for the mobile side, each pairing a numeric Cod, a
 * Descricao key and a relative Rota path. The static RotasDisponiveis factory holds all the logic
 * there is. On every call it builds the whole list from literals, with no input, lookup or
 * filtering, so any selection by Cod, Descricao or Rota happens in the caller. Instances have no
 * behaviour beyond their three settable properties, and the factory shares no state between calls,
 * so the data can only change by editing the literals below.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// Each instance is a plain record of one route. A caller can edit the properties of a returned
    /// entry or add its own entries to the list, and such changes stay inside that returned list,
    /// because the factory creates new objects on each call.
    /// </summary>
    public class RotaDisponivelMobile
    {
        /// <summary>
        /// Key-like label for the route. In the factory's list every Descricao is distinct, and
        /// most end in "Route"; two do not ("PreVendaConfigurador" at Cod 33 and "TesteURLPadrao"
        /// at Cod 48). Comparing with == or the default string.Equals is ordinal and
        /// case-sensitive, so "CLientesVendedoresRoute" at Cod 9 is only found when written with
        /// that exact casing.
        /// </summary>
        public string Descricao { get; set; }
        /// <summary>
        /// Relative path with no host and no leading slash. Some paths start with a version
        /// segment, such as "v4/ClientesMobile" at Cod 4 or "v3/MenusMobile" at Cod 27. Others end
        /// in a fixed segment, such as "LocalizacaoClientes/1" at Cod 13 or
        /// "v2/ProdutosMobile/Quantidade" at Cod 40. These segments are stored text, and nothing
        /// here adds or strips them. The same stem appears under several keys with different paths:
        /// Cod 52 to 55 give "v2/VisitasMobile", "VisitasMobile/1", "v3/VisitasMobile" and
        /// "VisitasMobile/Tipos". Rota is not unique, because Cod 51 and Cod 58 both hold
        /// "UsuariosRastreamentoMobile", so a search by Rota can return two entries.
        /// </summary>
        public string Rota { get; set; }
        /// <summary>
        /// Numeric identifier of the route. The factory assigns 1 through 100 in order with no gap
        /// or repeat, so in the returned list the entry at index i has Cod i + 1. For example,
        /// index 26 holds Cod 27, "MenusRoute". Appending a new entry with the next number at the
        /// end keeps that relation, while inserting one in the middle or skipping a number breaks
        /// it.
        /// </summary>
        public int Cod { get; set; }

        /// <summary>
        /// Takes no arguments and returns a newly allocated list of 100 entries each time, never
        /// null and never empty. Two calls never share a list or an entry object, so a caller that
        /// adds, removes or edits items affects only its own copy. The price is one list plus 100
        /// entry objects per call, which matters if it is called repeatedly in a loop. Because the
        /// routes exist only as these literals, adding a route or changing a path means editing
        /// this method and rebuilding.
        /// </summary>
        public static List<RotaDisponivelMobile> RotasDisponiveis()
        {
            // The collection initializer calls Add once per entry in source order, so the returned
            // list keeps exactly the written order, ascending by Cod. No capacity is given, so the
            // list's internal array starts empty and grows as the entries are added.
            return new List<RotaDisponivelMobile>()
            {
                new RotaDisponivelMobile { Cod = 1, Descricao = "AtividadeFiscalRoute", Rota  = "ClientesAtividadeFiscal" },
                new RotaDisponivelMobile { Cod = 2, Descricao = "BancosRoute", Rota = "v2/BancosMobile" },
                new RotaDisponivelMobile { Cod = 3, Descricao = "CidadesRoute", Rota = "Cidades" },
                new RotaDisponivelMobile { Cod = 4, Descricao = "ClientesRoute", Rota = "v4/ClientesMobile" },
                new RotaDisponivelMobile { Cod = 5, Descricao = "ClientesCategoriaRoute", Rota = "ClientesCategoriaMobile" },
                new RotaDisponivelMobile { Cod = 6, Descricao = "ClientePostRoute", Rota = "Clientes" },
                new RotaDisponivelMobile { Cod = 7, Descricao = "ClientesAreasRoute", Rota = "ClientesAreas" },
                new RotaDisponivelMobile { Cod = 8, Descricao = "ClientesFuncionariosRoute", Rota = "ClientesFuncionarios" },
                new RotaDisponivelMobile { Cod = 9, Descricao = "CLientesVendedoresRoute", Rota = "ClientesVendedoresMobile" },
                new RotaDisponivelMobile { Cod = 10, Descricao = "ClientesOcorrenciasRoute", Rota = "ClientesOcorrenciasMobile" },
                new RotaDisponivelMobile { Cod = 11, Descricao = "ClientesPontosFidelidadeRoute", Rota = "ClientesPontosFidelidadeMobile" },
                new RotaDisponivelMobile { Cod = 12, Descricao = "ClienteProdutoPrecoRoute", Rota = "ClienteProdutoPreco" },
                new RotaDisponivelMobile { Cod = 13, Descricao = "ClientePutLocalizacaoRoute", Rota = "LocalizacaoClientes/1" },
                new RotaDisponivelMobile { Cod = 14, Descricao = "CondicoesRoute", Rota = "CondicoesMobile" },
                new RotaDisponivelMobile { Cod = 15, Descricao = "ConfiguradorRoute", Rota = "v2/ConfiguradorGeralMobile" },
                new RotaDisponivelMobile { Cod = 16, Descricao = "CulturasRoute", Rota = "CulturasMobile" },
                new RotaDisponivelMobile { Cod = 17, Descricao = "DataRoute", Rota = "Data" },
                new RotaDisponivelMobile { Cod = 18, Descricao = "EmpresasRoute", Rota = "EmpresasMobile" },
                new RotaDisponivelMobile { Cod = 19, Descricao = "EspeciesSementeRoute", Rota = "EspeciesSementeMobile" },
                new RotaDisponivelMobile { Cod = 20, Descricao = "FatoresContaminacaoRoute", Rota = "FatoresContaminacaoMobile" },
                new RotaDisponivelMobile { Cod = 21, Descricao = "FuncionariosRoute", Rota = "v2/FuncionariosMobile" },
                new RotaDisponivelMobile { Cod = 22, Descricao = "InscricaoCampoRoute", Rota = "InscricaoCampoMobile" },
                new RotaDisponivelMobile { Cod = 23, Descricao = "LaudoVisitaImagemRoute", Rota = "LaudoVisitaImagemMobile" },
                new RotaDisponivelMobile { Cod = 24, Descricao = "LaudoVisitaGetRoute", Rota = "LaudoVisitaGetMobile" },
                new RotaDisponivelMobile { Cod = 25, Descricao = "LaudoVistoriaGetRoute", Rota = "LaudoVistoriaGetMobile" },
                new RotaDisponivelMobile { Cod = 26, Descricao = "LoginRoute", Rota = "LoginMobile" },
                new RotaDisponivelMobile { Cod = 27, Descricao = "MenusRoute", Rota = "v3/MenusMobile" },
                new RotaDisponivelMobile { Cod = 28, Descricao = "NaturezasRoute", Rota = "v3/NaturezasOperacaoMobile" },
                new RotaDisponivelMobile { Cod = 29, Descricao = "NotasRoute", Rota = "v3/NotasMobile" },
                new RotaDisponivelMobile { Cod = 30, Descricao = "PedidosGetRoute", Rota = "v3/PedidosMobile" },
                new RotaDisponivelMobile { Cod = 31, Descricao = "PedidosPostRoute", Rota = "v2/Pedidos" },
                new RotaDisponivelMobile { Cod = 32, Descricao = "PedidosStatusRoute", Rota = "PedidosStatus" },
                new RotaDisponivelMobile { Cod = 33, Descricao = "PreVendaConfigurador", Rota = "PrevendaConfiguradorPrecoMobile" },
                new RotaDisponivelMobile { Cod = 34, Descricao = "ProdutosRoute", Rota = "ProdutosMobile" },
                new RotaDisponivelMobile { Cod = 35, Descricao = "ProdutosCodigoBarraRoute", Rota = "ProdutosCodigoBarrasMobile" },
                new RotaDisponivelMobile { Cod = 36, Descricao = "ProdutosEstoquesRoute", Rota = "v3/ProdutosEstoquesMobile" },
                new RotaDisponivelMobile { Cod = 37, Descricao = "ProdutoGraosRoute", Rota = "ProdutosGraosMobile" },
                new RotaDisponivelMobile { Cod = 38, Descricao = "ProdutosGruposRoute", Rota = "ProdutosGrupos" },
                new RotaDisponivelMobile { Cod = 39, Descricao = "ProdutosPrecosRoute", Rota = "v2/ProdutosPrecosMobile" },
                new RotaDisponivelMobile { Cod = 40, Descricao = "QuantidadeProdutosRoute", Rota = "v2/ProdutosMobile/Quantidade" },
                new RotaDisponivelMobile { Cod = 41, Descricao = "ReceitaRoute", Rota = "ReceitasMobile" },
                new RotaDisponivelMobile { Cod = 42, Descricao = "ReceitaDiagnosticosRoute", Rota = "ReceitaDiagnosticosMobile" },
                new RotaDisponivelMobile { Cod = 43, Descricao = "SaldoFlexRoute", Rota = "SaldoFlexMobile" },
                new RotaDisponivelMobile { Cod = 44, Descricao = "StatusPedidosRoute", Rota = "Pedidos/Status" },
                new RotaDisponivelMobile { Cod = 45, Descricao = "TabelasPrecosRoute", Rota = "v3/ProdutosPrecosTiposMobile" },
                new RotaDisponivelMobile { Cod = 46, Descricao = "TabelasPrecosEmpresasRoute", Rota = "ProdutosPrecosTiposEmpresasMobile" },
                new RotaDisponivelMobile { Cod = 47, Descricao = "TabelasPrecosUsuariosRoute", Rota = "UsuarioProdutoPrecoTipoMobile" },
                new RotaDisponivelMobile { Cod = 48, Descricao = "TesteURLPadrao", Rota = "TesteComunicacao" },
                new RotaDisponivelMobile { Cod = 49, Descricao = "TitulosRoute", Rota = "v3/FinanceiroTitulosMobile" },
                new RotaDisponivelMobile { Cod = 50, Descricao = "UpdateRoute", Rota = "v2/AtualizacaoMobile" },
                new RotaDisponivelMobile { Cod = 51, Descricao = "UsuariosRastreamentoRoute", Rota = "UsuariosRastreamentoMobile" },
                new RotaDisponivelMobile { Cod = 52, Descricao = "VisitasPostRoute", Rota = "v2/VisitasMobile"},
                new RotaDisponivelMobile { Cod = 53, Descricao = "VisitasPutRoute", Rota = "VisitasMobile/1"},
                new RotaDisponivelMobile { Cod = 54, Descricao = "VisitasGetRoute", Rota = "v3/VisitasMobile"},
                new RotaDisponivelMobile { Cod = 55, Descricao = "VisitasTipoRoute", Rota = "VisitasMobile/Tipos"},
                new RotaDisponivelMobile { Cod = 56, Descricao = "VisitaTecnicaGetRoute", Rota = "VisitaTecnicaGetMobile"},
                new RotaDisponivelMobile { Cod = 57, Descricao = "ProdutosMarcasRoute", Rota = "ProdutosMarcasMobile" },
                new RotaDisponivelMobile { Cod = 58, Descricao = "UsuariosRastreamentoGetRoute", Rota = "UsuariosRastreamentoMobile"},
                new RotaDisponivelMobile { Cod = 59, Descricao = "VerificaPermissoesMenuRoute", Rota = "VerificaPermissoesMenuMobile"},
                new RotaDisponivelMobile { Cod = 60, Descricao = "BancosEmpresasRoute", Rota = "BancosEmpresas"},
                new RotaDisponivelMobile { Cod = 61, Descricao = "UsuariosBancosRoute", Rota = "UsuariosBancos"},
                new RotaDisponivelMobile { Cod = 62, Descricao = "UsuariosRoute", Rota = "UsuariosMobile"},
                new RotaDisponivelMobile { Cod = 63, Descricao = "BandeiraCartaoRoute", Rota = "BandeiraCartao"},
                new RotaDisponivelMobile { Cod = 64, Descricao = "BandeiraCartaoTaxaCreditoRoute", Rota = "BandeiraCartaoTaxaCredito"},
                new RotaDisponivelMobile { Cod = 65, Descricao = "BandeiraCartaoEmpresaRoute", Rota = "BandeiraCartaoEmpresa" },
                new RotaDisponivelMobile { Cod = 66, Descricao = "ERP360MobileLimitesClientesRoute", Rota = "ERP360MobileLimitesClientes" },
                new RotaDisponivelMobile { Cod = 67, Descricao = "LaudoVisitaPostRoute", Rota = "LaudoVisitaPostMobile" },
                new RotaDisponivelMobile { Cod = 68, Descricao = "ClienteInscricaoRoute", Rota = "ClienteInscricaoMobile" },
                new RotaDisponivelMobile { Cod = 69, Descricao = "CondicoesEmpresasRoute", Rota = "CondicoesEmpresasMobile" },
                new RotaDisponivelMobile { Cod = 70, Descricao = "CalculoImpostosRoute", Rota = "CalculaImpostos" },
                new RotaDisponivelMobile { Cod = 71, Descricao = "EnvioNotaRoute", Rota = "ERP360MobileNota" },
                new RotaDisponivelMobile { Cod = 72, Descricao = "ReimpressaoNotaRoute", Rota = "ERP360MobileReemprimirNFe" },
                new RotaDisponivelMobile { Cod = 73, Descricao = "EmbalagensRoute", Rota = "EmbalagensMobile" },
                new RotaDisponivelMobile { Cod = 74, Descricao = "PeneirasRoute", Rota = "PeneirasMobile" },
                new RotaDisponivelMobile { Cod = 75, Descricao = "SementesTratamentosRoute", Rota = "SementesTratamentosMobile" },
                new RotaDisponivelMobile { Cod = 76, Descricao = "ProdutosKitRoute", Rota = "ProdutosKitMobile" },
                new RotaDisponivelMobile { Cod = 77, Descricao = "ProdutosGradeRoute", Rota = "ProdutosGradeMobile" },
                new RotaDisponivelMobile { Cod = 78, Descricao = "ProdutosGradeTipoRoute", Rota = "ProdutosGradeTipoMobile" },
                new RotaDisponivelMobile { Cod = 79, Descricao = "ProdutosEstoquesGradesRoute", Rota = "ProdutosEstoquesGradesMobile" },
                new RotaDisponivelMobile { Cod = 80, Descricao = "ProdutosEstoquesDisponivelGradesRoute", Rota = "v2/ProdutosEstoquesDisponivelGradesMobile" },
                new RotaDisponivelMobile { Cod = 81, Descricao = "ClienteAtividadeRoute", Rota = "ClienteAtividadeMobile" },
                new RotaDisponivelMobile { Cod = 82, Descricao = "CadastroContribuinteSefazRoute", Rota = "CadastroContribuinteSefazMobile" },
                new RotaDisponivelMobile { Cod = 83, Descricao = "TiposAplicacaoAgrotoxicosRoute", Rota = "TiposAplicacaoAgrotoxicosMobile" },
                new RotaDisponivelMobile { Cod = 84, Descricao = "TipoEstoqueRoute", Rota = "TipoEstoqueMobile" },
                new RotaDisponivelMobile { Cod = 85, Descricao = "ContagemPostRoute", Rota = "ContagensMobile" },
                new RotaDisponivelMobile { Cod = 86, Descricao = "ConfiguradorCodigoBarrasEtiquetasRoute", Rota = "ConfiguradorCodigoBarrasEtiquetasMobile" },
                new RotaDisponivelMobile { Cod = 87, Descricao = "ProdutosGradeTipoCodigosExternoRoute", Rota = "ProdutosGradeTipoCodigosExternoMobile" },
                new RotaDisponivelMobile { Cod = 88, Descricao = "LimiteSaldoClienteRoute", Rota = "LimiteSaldoClientesMobile" },
                new RotaDisponivelMobile { Cod = 89, Descricao = "RegrasPromocoesRoute", Rota = "RegrasPromocoesMobile" },
                new RotaDisponivelMobile { Cod = 90, Descricao = "RegrasPromocoesEmpresaRoute", Rota = "RegrasPromocoesEmpresaMobile" },
                new RotaDisponivelMobile { Cod = 91, Descricao = "VisitasImpressaoRoute", Rota = "VisitasMobileImpressao" },
                new RotaDisponivelMobile { Cod = 92, Descricao = "TelefoneTiposRoute", Rota = "TelefoneTiposMobile" },
                new RotaDisponivelMobile { Cod = 93, Descricao = "PedidosExcluidosRoute", Rota = "PedidosExcluidosMobile" },
                new RotaDisponivelMobile { Cod = 94, Descricao = "NotasAssinaturasPostRoute", Rota = "NotasAssinaturasMobile" },
                new RotaDisponivelMobile { Cod = 95, Descricao = "NotasArquivosPostRoute", Rota = "NotasArquivosMobile" },
                new RotaDisponivelMobile { Cod = 96, Descricao = "SincronizacaoLogPostRoute", Rota = "SincronizacaoLogMobile" },
                new RotaDisponivelMobile { Cod = 97, Descricao = "SituacaoLaudoVisitaPostRoute", Rota = "SituacaoLaudoVisitaMobile" },
                new RotaDisponivelMobile { Cod = 98, Descricao = "TiposAplicacaoAgrotoxicoEquipamentosRoute", Rota = "TiposAplicacaoAgrotoxicoEquipamentosMobile" },
                new RotaDisponivelMobile { Cod = 99, Descricao = "RegrasAtribuicaoTabelasPrecoRoute", Rota = "RegrasAtribuicaoTabelasPrecoMobile" },
                new RotaDisponivelMobile { Cod = 100, Descricao = "VincularDispositivoPostRoute", Rota = "VincularDispositivoMobile" },
            };
        }
    }
}
