/*
 * Carries one NCM/CEST link of an ICMS rule and builds instances from nullable inputs.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NCMCEST.Entidades
{
    public class MV_NCMCESTRegrasICMS
    {
        public int Cod { get; set; }
        public string NCM { get; set; }
        public string CEST { get; set; }
        public int CodRegrasICMS { get; set; }

        /// <summary>
        /// Set to link a new record to its rule entity in GravarRegrasICMSNCMCEST.
        /// </summary>
        internal TAB_RegrasICMS TAB_RegrasICMS { get; set; }

        /// <summary>
        /// Null codes become 0; CEST passes through TextoHelper.SubstituiCaracteresHTML while NCM
        /// is stored as given.
        /// </summary>
        public static MV_NCMCESTRegrasICMS MapearMV(int? Cod = 0, string ncm = "", string cest = "", int? codRegrasICMS = 0)
        {
            return new MV_NCMCESTRegrasICMS
            {
                Cod = Cod ?? default(int),
                NCM = ncm,
                CEST = TextoHelper.SubstituiCaracteresHTML(cest),
                CodRegrasICMS = codRegrasICMS ?? default(int)
            };
        }
    }
}
