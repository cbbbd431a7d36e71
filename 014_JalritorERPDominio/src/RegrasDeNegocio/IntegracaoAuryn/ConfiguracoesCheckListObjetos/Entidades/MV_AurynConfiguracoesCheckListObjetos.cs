using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.ConfiguracoesCheckListObjetos.Entidades
{
    /// <summary>
    /// The object a service order from the order platform is opened for, and the checklist items of
    /// its configuration filled from the platform's JSON fields.
    /// </summary>
    public class MV_AurynConfiguracoesCheckListObjetos
    {
        public int CodObjeto { get; set; }
        public List<MV_AurynCampoCheckListObjeto> Campos { get; set; } = new List<MV_AurynCampoCheckListObjeto>();
    }

    /// <summary>
    /// A checklist item and the JSON field (group, field and child field) its value is read from.
    /// </summary>
    public class MV_AurynCampoCheckListObjeto
    {
        public int CodObjetosConfiguracaoCheckList { get; set; }
        public string DescricaoGrupo { get; set; }
        public string DescricaoCampo { get; set; }
        public string DescricaoCampoFilho { get; set; }
    }
}
