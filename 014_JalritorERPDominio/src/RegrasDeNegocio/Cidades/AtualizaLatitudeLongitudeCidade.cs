using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Cidades
{
    /// <summary>
    /// Stores a city's coordinates once they were found, so later maps need no lookup.
    /// </summary>
    public class AtualizaLatitudeLongitudeCidade
    {
        private DataBaseEntities _db;

        public AtualizaLatitudeLongitudeCidade(DataBaseEntities db)
        {
            _db = db;
        }

        /// <summary>
        /// Writes only the two coordinate columns of the city and saves them.
        /// </summary>
        public void AtualizaLatitudeLongitude(int codCidades, string lat, string lng)
        {
            var cidade = _db.TAB_Cidades.Find(codCidades);
            if (cidade == null)
                return;

            cidade.Lat = lat;
            cidade.Lng = lng;
            var entrada = _db.Entry(cidade);
            entrada.Property(x => x.Lat).IsModified = true;
            entrada.Property(x => x.Lng).IsModified = true;
            _db.SaveChanges();
        }
    }
}
