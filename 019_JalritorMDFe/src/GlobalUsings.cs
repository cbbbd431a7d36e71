// The state codes by abbreviation are the CT-e part's enum (Jalritor.CT_e), which the manifest shares.
global using Tipo_Cod_Estados_IBGE = Jalritor.CT_e.Tipo_Cod_Estados_IBGE;
