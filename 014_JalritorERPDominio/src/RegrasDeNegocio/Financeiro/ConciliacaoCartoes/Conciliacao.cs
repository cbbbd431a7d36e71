/*
 * Reads an uploaded card-reconciliation file and returns a ConciliacaoCartoes result, choosing a
 * parser by file type. Only the Getnet type is handled, through ConciliacaoGetnet, which gets this
 * object's database context.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.Getnet;
using Jalritor.ERP.Dominio.Repositorio;
using System.IO;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes
{
    public class Conciliacao
    {
        public DataBaseEntities db;

        public Conciliacao(DataBaseEntities db)
        {
            // With a null argument this instance creates its own context. Passing one lets the
            // caller share a context it already holds.
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        public Entidades.ConciliacaoCartoes InterpretarArquivo(Stream Arquivo, Entidades.Enumerados TipoDeArquivo)
        {
            Entidades.ConciliacaoCartoes Conciliacao = new Entidades.ConciliacaoCartoes();
            // Any other file type returns the empty object created above, with no parsing and no
            // error.
            if (TipoDeArquivo == Entidades.Enumerados.Getnet)
            {
                ConciliacaoGetnet ConciliacaoGetnet = new ConciliacaoGetnet(db);
                Conciliacao = ConciliacaoGetnet.RetornaTitulos(Arquivo);
            }

            return Conciliacao;
        }
    }
}
