-- First-run data: the company row and one administrator (web user admin, employee 1).
INSERT INTO sisConfiguracaoGeral (Codigo, NomeEmpresa, ImprimirLogo) VALUES (1, 'Empresa Demo', 0);
INSERT INTO Pessoal (NumeroEmpregado, Nome) VALUES (1, 'Administrador');
INSERT INTO Utilizadores (Login, NumeroEmpregado, Administrador) VALUES ('admin', 1, -1);
-- The filter editor's fixed lists (operator codes as the filter engine reads them; conjunction 1 = Or, 2 = And).
INSERT INTO FixaFiltrosOperadores (Codigo, Descricao) VALUES (1, 'Igual'), (2, 'Diferente'), (3, 'Maior ou igual'),
  (4, 'Menor ou igual'), (5, 'Maior'), (6, 'Semelhante'), (7, 'Em'), (8, 'Menor');
INSERT INTO FixaFiltrosCondicoes (Codigo, Descricao) VALUES (1, 'Ou'), (2, 'E');
-- The ordinary rubric type (condominium ledger); the page seeds types 6-9 itself.
INSERT INTO MeiosMateriaisTipos (CodigoTipo, Descricao) VALUES (0, 'Normal');
