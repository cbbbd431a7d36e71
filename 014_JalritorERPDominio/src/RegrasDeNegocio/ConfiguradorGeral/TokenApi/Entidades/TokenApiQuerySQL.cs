/*
 * Input for GravarTokenApiQuerySQL: a Cod above zero means update of that row, otherwise insert,
 * and every other field is copied onto the entity.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.TokenApi.Entidades
{
    public class TokenApiQuerySQL
    {
        public int Cod { get; set; }
        public int CodTokenApi { get; set; }
        public string Descricao { get; set; }
        public TipoTokenAPIQuerySQL Tipo { get; set; }
        public TipoRetornoTokenAPIQuerySQL TipoRetorno { get; set; }
        public string QuerySQL { get; set; }
    }
}
