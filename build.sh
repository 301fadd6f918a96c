#!/bin/bash
# Builds every project in the build and assembles the site in site/ (bin/, web.config, each page at its URL).
set -e
cd "$(dirname "$0")"
. "${SETTINGS:-./settings.env}"
dotnet build App.slnx -nologo -v q -clp:NoSummary
rm -rf "$SITE_DIR" && mkdir -p "$SITE_DIR"/bin
for d in LordaVex stubs/SqlStandIn 0*_part/src; do
  for f in "$d"/bin/Debug/*.dll; do [ -f "$f" ] && cp "$f" "$SITE_DIR"/bin/; done
done
sed -e "s/@DB_PORT@/$DB_PORT/; s/@DB_NAME@/$DB_NAME/; s/@DB_USER@/$DB_USER/; s/@DB_PASSWORD@/$DB_PASSWORD/" \
    -e "s|@PROCESSADOR@|$PWD/stubs/processador.sh|" web.config > "$SITE_DIR"/web.config
# Each page's markup, from beside its code-behind, at the URL the code uses.
page() { [ -f "$1" ] && mkdir -p "$SITE_DIR/$(dirname "$2")" && cp "$1" "$SITE_DIR/$2"; }
for f in 001_part/src/rpt*.aspx 006_part/src/rpt*.aspx; do page "$f" "relatorios/$(basename "$f")"; done
# The print pages the condominium screens open: the generic report page prints the SQL and title they stored.
page 001_part/src/rptObras.aspx Condominios/relatorios/rptMovimentos.aspx
page 001_part/src/rptObras.aspx Condominios/relatorios/rptRelatorioAnual.aspx
page 003_part/src/PontoPessoalHorario.aspx PontoPessoalHorario.aspx
page 004_part/src/Movimentos.aspx Condominios/Movimentos.aspx
page 004_part/src/RelatorioAnual.aspx Condominios/RelatorioAnual.aspx
page 005_part/src/Controlo1CentroCustoCategoria.aspx Controlo1CentroCustoCategoria.aspx
page 002_part/src/ControloExtrasAnual.aspx ControloExtrasAnual.aspx
page 002_part/src/TurnoDataGrelha.aspx TurnoDataGrelha.aspx
# rptTurnoDataGrelha's day links are relative: they open it beside the print page too.
page 002_part/src/TurnoDataGrelha.aspx relatorios/TurnoDataGrelha.aspx
page 007_part/src/faltas.aspx faltas.aspx
page 009_part/src/TotalFaltasAnual.aspx TotalFaltasAnual.aspx
page 008_part/src/pontopessoal.aspx pontopessoal.aspx
