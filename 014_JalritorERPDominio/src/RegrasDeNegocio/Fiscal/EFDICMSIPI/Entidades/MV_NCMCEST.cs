/*
 * Holds a code, an NCM and a CEST value; MapearMV builds one, turning a null Cod into 0 and
 * passing the CEST text through TextoHelper.SubstituiCaracteresHTML while keeping the NCM as
 * given.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Entidades
{
    public class MV_NCMCEST
    {
        public int Cod { get; set; }
        public string NCM { get; set; }
        public string CEST { get; set; }

        public static MV_NCMCEST MapearMV(int? Cod = 0, string ncm = "", string cest = "")
        {
            return new MV_NCMCEST()
            {
                Cod = Cod.GetValueOrDefault(),
                NCM = ncm,
                CEST = TextoHelper.SubstituiCaracteresHTML(cest)
            };
        }
    }
}
