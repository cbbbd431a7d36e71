// The project's conversion, format, text and enum helpers (Evvavex.Util) for every file of the part.
global using Evvavex.Util;
