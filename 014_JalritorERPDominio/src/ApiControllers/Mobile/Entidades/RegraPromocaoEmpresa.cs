namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A company a promotion rule applies to, as the mobile app reads it (0 where none is named).
    /// </summary>
    public class RegraPromocaoEmpresa
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodRegrasPromocoes { get; set; }
    }
}
