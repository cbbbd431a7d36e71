/*
 * Checks the database model that Entity Framework builds from the mapping classes. It does this by
 * writing the context's model out as EDMX with EdmxWriter and reading the StorageModels (store)
 * section with LINQ to XML. Each model test rebuilds that section through ModeloDoBanco, then
 * checks table names, column types and lengths, schemas, and the foreign-key columns inside
 * ReferentialConstraint elements. The last test instead turns a LINQ query into SQL text to see
 * how database functions are emitted.
 */
using System.Data.Entity.Infrastructure;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Linq;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    public class ModeloTests
    {
        /// <summary>
        /// The store side of the model the context builds from the assembly's *Map classes.
        /// </summary>
        private static XElement ModeloDoBanco()
        {
            // The EDMX is collected in memory, and the XmlWriter is disposed at the end of the
            // using before the text is parsed, so all of its output has been flushed into texto.
            var texto = new StringWriter();
            using (var db = ContextoSemServidor.Abrir())
            using (var xml = XmlWriter.Create(texto))
                EdmxWriter.WriteEdmx(db, xml);

            // Matching on LocalName ignores the EDMX and SSDL XML namespaces. Single makes the
            // test fail if the store section is missing or repeated.
            return XDocument.Parse(texto.ToString()).Descendants().Single(e => e.Name.LocalName == "StorageModels");
        }

        private static XElement TabelaDoBanco(string tabela)
        {
            // Single throws when no store entity type has this name or when more than one does, so
            // a misspelled or duplicated table fails loudly.
            return ModeloDoBanco().Descendants().Single(e => e.Name.LocalName == "EntityType" && (string)e.Attribute("Name") == tabela);
        }

        private static XElement Coluna(XElement tabela, string nome)
        {
            // Only the table's direct Property children are searched, and Single requires exactly
            // one column with this name.
            return tabela.Elements().Single(e => e.Name.LocalName == "Property" && (string)e.Attribute("Name") == nome);
        }

        [Fact]
        public void MapasDefinemTabelasEColunasSemPluralizar()
        {
            // The unpluralized name TAB_Auditoria must exist as written. Acao must be a varchar
            // column with MaxLength 15, both taken from the map.
            var auditoria = TabelaDoBanco("TAB_Auditoria");
            Assert.Equal("varchar", (string)Coluna(auditoria, "Acao").Attribute("Type"));
            Assert.Equal("15", (string)Coluna(auditoria, "Acao").Attribute("MaxLength"));

            var configuracao = TabelaDoBanco("TAB_ConfiguradorGeral");
            Assert.Equal("money", (string)Coluna(configuracao, "ValorMinimoBoleto").Attribute("Type"));
            Assert.Equal("date", (string)Coluna(configuracao, "DataUltimaVerificacaoNCM").Attribute("Type"));
            Assert.Equal("5", (string)Coluna(configuracao, "DespesasAcessoriasClienteNFHoraInicialTurno").Attribute("MaxLength"));
        }
    

        [Fact]
        public void TabelasDeOutrosEsquemasERelacoesVemDosMapas()
        {
            var ssdl = ModeloDoBanco();

            // CRM and fleet accounts share the table name, each in its own schema.
            var contas = ssdl.Descendants().Where(e => e.Name.LocalName == "EntitySet" && (string)e.Attribute("Table") == "TAB_Contas")
                .Select(e => (string)e.Attribute("Schema")).OrderBy(s => s);
            Assert.Equal(new[] { "crm", "frota" }, contas);

            // This picks the single constraint whose principal key is Cod and whose dependent is
            // TAB_Cidades.CodTipologia. The principal's role name then has to be
            // TAB_ClientesTipologia.
            var tipologia = ssdl.Descendants().Where(e => e.Name.LocalName == "ReferentialConstraint")
                .Single(r => r.Elements().Any(e => e.Name.LocalName == "Principal" && e.Descendants().Any(p => (string)p.Attribute("Name") == "Cod"))
                          && r.Elements().Any(e => e.Name.LocalName == "Dependent" && (string)e.Attribute("Role") == "TAB_Cidades" && e.Descendants().Any(p => (string)p.Attribute("Name") == "CodTipologia")));
            Assert.Equal("TAB_ClientesTipologia", (string)tipologia.Elements().Single(e => e.Name.LocalName == "Principal").Attribute("Role"));
        }
    

        [Fact]
        public void LigacoesAoFuncionarioUsamAsColunasQueOsDependentesTem()
        {
            // Each constraint whose principal is TAB_Funcionarios becomes a string such as
            // "TAB_Usuarios.CodFuncionarios". Calling Single on the dependent assumes one
            // PropertyRef, so a composite key would throw.
            var restricoes = ModeloDoBanco().Descendants().Where(e => e.Name.LocalName == "ReferentialConstraint")
                .Where(r => (string)r.Elements().Single(e => e.Name.LocalName == "Principal").Attribute("Role") == "TAB_Funcionarios")
                .Select(r => r.Elements().Single(e => e.Name.LocalName == "Dependent"))
                .Select(d => (string)d.Attribute("Role") + "." + (string)d.Elements().Single().Attribute("Name"))
                .ToList();

            Assert.Contains("TAB_RequisicoesCompras.CodFuncionarios", restricoes);
            Assert.Contains("TAB_Usuarios.CodFuncionarios", restricoes);
            Assert.Contains("TAB_FuncionariosGerentesAuxiliares.CodFuncionariosGerentesAuxiliares", restricoes);
            // TAB_RequisicoesCompras must reach TAB_Funcionarios only through CodFuncionarios,
            // with no second foreign-key column.
            Assert.Empty(restricoes.Where(c => c.StartsWith("TAB_RequisicoesCompras.") && c != "TAB_RequisicoesCompras.CodFuncionarios"));
        }

        [Fact]
        public void LigacoesDoEquipamentoAosTiposDeAplicacaoUsamACodEquipamentos()
        {
            var colunas = ModeloDoBanco().Descendants().Where(e => e.Name.LocalName == "ReferentialConstraint")
                .Where(r => (string)r.Elements().Single(e => e.Name.LocalName == "Principal").Attribute("Role") == "agrotoxico_TAB_Equipamentos")
                .Select(r => r.Elements().Single(e => e.Name.LocalName == "Dependent"))
                .Where(d => (string)d.Attribute("Role") == "agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos")
                .Select(d => (string)d.Elements().Single().Attribute("Name"));

            // Comparing with a one-element array requires exactly one constraint between these two
            // roles, using CodEquipamentos.
            Assert.Equal(new[] { "CodEquipamentos" }, colunas);
        }

        [Fact]
        public void SeguroDaCargaLigaAoClienteOResponsavelEASeguradora()
        {
            var colunas = ModeloDoBanco().Descendants().Where(e => e.Name.LocalName == "ReferentialConstraint")
                .Where(r => (string)r.Elements().Single(e => e.Name.LocalName == "Principal").Attribute("Role") == "TAB_Clientes")
                .Select(r => r.Elements().Single(e => e.Name.LocalName == "Dependent"))
                .Where(d => (string)d.Attribute("Role") == "TAB_MDFeSeguroCarga")
                .Select(d => (string)d.Elements().Single().Attribute("Name"))
                .OrderBy(c => c);

            // Ordering lets the two Clientes foreign keys be compared regardless of the order in
            // which the constraints appear.
            Assert.Equal(new[] { "CodClientesResponsavelSeguro", "CodClientesSeguradora" }, colunas);
        }

        [Fact]
        public void FuncoesDoBancoViramChamadasNoSql()
        {
            using (var db = ContextoSemServidor.Abrir())
            {
                // ToString on the query returns the SQL it would generate without running it. The
                // literal 2 must appear inline as a function argument.
                var sql = db.Set<Repositorio.ModelERP.TAB_Umidade>()
                    .Select(u => new { Email = db.FUN_EmailCliente(u.CodEmpresas, 2), Custo = db.FUN_CustoCotacaoLiquidoComponentes(u.Cod) })
                    .ToString();

                Assert.Contains("[dbo].[FUN_EmailCliente]([Extent1].[CodEmpresas], 2)", sql);
                Assert.Contains("[dbo].[FUN_CustoCotacaoLiquidoComponentes]([Extent1].[Cod])", sql);
            }
        }
    }
}
