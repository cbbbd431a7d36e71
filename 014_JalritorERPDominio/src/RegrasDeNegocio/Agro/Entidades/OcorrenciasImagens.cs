/*
 * Carries an occurrence code together with the uploaded image files that belong to it.
 */
using Jalritor.Util.UI;
using System.Collections.Generic;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agro.Entidades
{
    public class OcorrenciasImagens
    {
        public int CodOcorrencias { get; set; }
        public List<ArquivosHelper.Arquivo> Arquivos { get; set; }

    }
}
