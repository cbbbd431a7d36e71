/*
 * Carries the result of sending one agronomic prescription: its code, the integration type, the
 * success flag, the error reason and the returned prescription number. It is passed to the
 * prescriptions' GravarStatusIntegracao.Gravar.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Receitas.Entidades
{
    class ReceitaAgronomicaIntegracoes
    {
        public int CodReceitaAgronomica { get; set; }
        public TipoIntegracao TipoIntegracao { get; set; }
        public bool Integrado { get; set; }
        public string Motivo { get; set; }
        public string NumeroReceita { get; set; }
    }
}
