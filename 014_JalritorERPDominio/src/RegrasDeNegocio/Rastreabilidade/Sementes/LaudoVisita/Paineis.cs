/*
 * Numbers five visit-report panels from 0 to 4 without gaps; none carries a Description attribute.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Rastreabilidade.Sementes.LaudoVisita
{
    public enum Paineis
    {
        DadosPrincipais = 0,
        DadosAdicionais = 1,
        DadosVisitas = 2,
        Imagens = 3,
        Trajeto = 4,
    }
}
