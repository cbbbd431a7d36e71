/*
 * Reads and updates the numbering configuration, kept per company and series, that numbers fiscal
 * notes. RetornaNumero finds the series through a natureza de operação. It then builds a
 * NumeroNota that proposes the stored number plus one, or a fresh entry starting at 1 when no
 * configuration row exists. AtualizaNumeroNota writes a NumeroNota back: it updates the matching
 * row, or adds a new one when Cod finds nothing. Nothing is saved here, so the caller must call
 * SaveChanges on the same context.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota
{
    public static class NumeroNotaHelper
    {
        public static NumeroNota RetornaNumero(DataBaseEntities db, int codEmpresas, int codNaturezaOperacao)
        {
            // Only the Serie column is projected from the natureza de operação.
            var naturezaOperacao = (from nat in db.TAB_NaturezaOperacao
                                    where nat.Cod == codNaturezaOperacao
                                    select new { nat.Serie }).FirstOrDefault();

            return RetornaNumero(db, codEmpresas, naturezaOperacao.Serie);
        }

        private static NumeroNota RetornaNumero(DataBaseEntities db, int codEmpresas, string serie)
        {
            // A null or blank series falls back to "01".
            if (string.IsNullOrWhiteSpace(serie))
                serie = "01";

            NumeroNota numeroNota = new NumeroNota();
            TAB_ConfiguradorNumeracoes configurador = db.TAB_ConfiguradorNumeracoes
                .Where(num => num.CodEmpresas == codEmpresas && num.Serie.Equals(serie))
                .FirstOrDefault();

            if (configurador != null)
            {
                numeroNota.Cod = configurador.Cod;
                numeroNota.CodEmpresas = configurador.CodEmpresas.GetValueOrDefault();
                numeroNota.Serie = configurador.Serie;
                numeroNota.Modelo = configurador.Modelo ?? string.Empty;
                // The stored Numero is the last number used. For example, stored 41 proposes 42,
                // and a null stored number proposes 1.
                numeroNota.Numero = (int)configurador.Numero.GetValueOrDefault() + 1;
            }
            else
            {
                // Cod 0 marks an entry with no configurator row yet, which AtualizaNumeroNota then
                // inserts.
                numeroNota.Cod = 0;
                numeroNota.CodEmpresas = codEmpresas;
                numeroNota.Serie = serie;
                numeroNota.Modelo = "UN";
                numeroNota.Numero = 1;
            }

            return numeroNota;
        }

        public static void AtualizaNumeroNota(ref DataBaseEntities db, NumeroNota numeroNota)
        {
            TAB_ConfiguradorNumeracoes configurador = db.TAB_ConfiguradorNumeracoes.Find(numeroNota.Cod);
            bool existente = true;

            if (configurador == null)
            {
                RepositorioEF<TAB_ConfiguradorNumeracoes> repositorio = new RepositorioEF<TAB_ConfiguradorNumeracoes>() { Context = db };
                configurador = new TAB_ConfiguradorNumeracoes();
                // The new row's key comes from the repository's GetNext on Cod, using the same
                // context.
                configurador.Cod = repositorio.GetNext(x => x.Cod, null, false);
                existente = false;
            }

            configurador.CodEmpresas = numeroNota.CodEmpresas;
            configurador.Modelo = numeroNota.Modelo;
            configurador.Numero = numeroNota.Numero;
            configurador.Serie = numeroNota.Serie;

            // An existing row is marked Modified, so the caller's next SaveChanges issues an
            // update; a new row is added instead, so it is inserted.
            if (existente)
                db.Entry(configurador).State = EntityState.Modified;
            else
                db.TAB_ConfiguradorNumeracoes.Add(configurador);
        }
    }
}
