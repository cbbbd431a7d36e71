/*
 * Row shape for listing message-sending routines. TipoRotinaDescricao is recomputed from
 * TipoRotina through the enum description helper on every read, so it needs no storage or mapping.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.Entidades
{
    public class MV_ConsultaRotinasAutomaticasEnvioMensagens
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public List<int> CodEmpresas { get; set; }
        public int DiasAnalise { get; set; }
        public TipoRotinaEnvioMensagens TipoRotina { get; set; }
        public string TipoRotinaDescricao { get { return EnumHelper.RetornaDescricaoDoEnumerado(TipoRotina, true); } }
    }
}
