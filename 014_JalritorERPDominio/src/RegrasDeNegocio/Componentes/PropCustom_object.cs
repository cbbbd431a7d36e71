namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    /// <summary>
    /// A code and a description to bind where a list of some other type is expected (a combo box
    /// reading Cod and Descricao, like the product lot filler).
    /// </summary>
    public class PropCustom_object<TCod, TDescricao>
    {
        public PropCustom_object(TCod cod, TDescricao descricao)
        {
            Cod = cod;
            Descricao = descricao;
        }

        public TCod Cod { get; set; }
        public TDescricao Descricao { get; set; }
    }
}
