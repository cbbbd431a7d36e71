/*
 * id and nome pair shared by the category and cultivar lookups.
 */
namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Sementes.Model {
    class Sementes {
      public int id { get; set; }
      public string nome { get; set; }
    }
}
