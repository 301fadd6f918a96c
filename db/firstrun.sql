-- First-run data: the company row and one administrator (web user admin, employee 1).
INSERT INTO sisConfiguracaoGeral (Codigo, NomeEmpresa, ImprimirLogo) VALUES (1, 'Empresa Demo', 0);
INSERT INTO Pessoal (NumeroEmpregado, Nome) VALUES (1, 'Administrador');
INSERT INTO Utilizadores (Login, NumeroEmpregado, Administrador) VALUES ('admin', 1, -1);
