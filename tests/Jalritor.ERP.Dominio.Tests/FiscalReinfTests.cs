using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF;
using Jalritor.ERP.Dominio.Repositorio;
using SqlServer.Tests;
using Xunit;
using ReinfEvento = Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Reinf;
using FiltrosReinf = Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Filtros;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// REINF events kept on the context over the SQL Server stand-in: an event recorded, listed for
    /// its company, period and event code, and dropped when its return is a rejection; and the
    /// interstate payment slip's printed line.
    /// </summary>
    public class FiscalReinfTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public FiscalReinfTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Reinf') IS NULL CREATE TABLE TAB_Reinf (Cod int IDENTITY(1,1) PRIMARY KEY, CodEmpresas int NOT NULL, CodEmpresasContribuinte int NOT NULL, Evento varchar(10) NULL, IDEvento varchar(50) NULL, IDLote varchar(50) NULL, IDArquivo varchar(50) NULL, PeriodoApuracao varchar(7) NULL, CodUsuarios int NOT NULL, Situacao varchar(50) NULL, XMLEnvio varchar(max) NULL, XMLRetorno varchar(max) NULL, Hash varchar(100) NULL, NumeroRecibo varchar(50) NULL, DataHoraProcesso datetime NULL, CodRetorno int NULL, NumeroProtocoloEntrada varchar(50) NULL, ProtocoloEnvioLote varchar(50) NULL, CNPJPrestador varchar(14) NULL, InscricaoTomador varchar(14) NULL, InscricaoEstabelecimento varchar(14) NULL, InscricaoProdutor varchar(14) NULL, CNPJBeneficiarioPessoaJuridica varchar(14) NULL, CPFBeneficiarioPessoaFisica varchar(11) NULL, IndicativoAberturaFechamentoR4000 tinyint NOT NULL, EventoExcluido varchar(10) NULL, IDEventoExcluido varchar(50) NULL)");
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        private static ReinfEvento Evento2010(string periodo, string cnpjPrestador) => new ReinfEvento
        {
            CodEmpresas = 5, CodEmpresasContribuinte = 5, Evento = "2010", IDEvento = "ID" + cnpjPrestador + periodo,
            PeriodoApuracao = periodo, CodUsuarios = 1, CNPJPrestador = cnpjPrestador, Situacao = "Enviado"
        };

        [Fact]
        public void EventoGravadoEhListadoNoSeuPeriodoEExcluidoQuandoRejeitado()
        {
            int cod;
            using (var db = Abrir())
            {
                cod = new GravarReinf(db).Gravar(Evento2010("2024-03", "11222333000181"), persisteEntidade: true).Cod;
                new GravarReinf(db).Gravar(Evento2010("2024-04", "44555666000199"), persisteEntidade: true);
            }

            using (var db = Abrir())
            {
                var filtros = new FiltrosReinf { Evento = "2010", CodEmpresas = new List<int> { 5 }, DataFinal = new DateTime(2024, 3, 31) };
                var linha = Assert.Single(new ConsultarReinf(db).CarregarDados(filtros).ToList());
                Assert.Equal(cod, linha.Cod);
                Assert.Equal("11222333000181", linha.Documento);
                Assert.Equal("", linha.SituacaoFechamento);
            }

            using (var db = Abrir())
            {
                var rejeitado = Evento2010("2024-03", "11222333000181");
                rejeitado.Edit = true;
                rejeitado.Cod = cod;
                rejeitado.CodRetorno = 1;
                new GravarReinf(db).Gravar(rejeitado, persisteEntidade: true);
            }

            using (var db = Abrir())
            {
                Assert.False(db.TAB_Reinf.Any(r => r.Cod == cod));
                Assert.Equal(1, db.TAB_Reinf.Count(r => r.CodEmpresas == 5));
            }
        }

        [Fact]
        public void LinhaDigitavelDaGuiaSaiEmBlocosComSeusDigitos()
        {
            var linha = Gerar.FormatarLinhaDigitavel("858000000011234567890129876543210987654321098765");

            Assert.Equal("85800000001 1 23456789012 9 87654321098 7 65432109876 5", linha);
        }
    }
}
