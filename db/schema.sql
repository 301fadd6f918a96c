-- Application database: tables, views and dbo functions, in PostgreSQL 15.
-- Loaded after stubs/compat.sql. Names are unquoted (folded to lower case), as the code spells
-- them in several cases. Flags are integers (-1 yes, 0 no). Times of day and durations are
-- timestamps on the 1899-12-30 base date. Counters are plain integers the code fills itself.

CREATE SCHEMA IF NOT EXISTS dbo;

-- Staff, schedules, punches and hours --------------------------------------------------------

CREATE TABLE Pessoal (
    NumeroEmpregado integer PRIMARY KEY,
    Nome            text,
    CentroCusto     text,
    Categoria       text,
    Oficina         text,
    IdObjecto       integer,
    Processar       integer                    -- -1 asks the processing program to redo the employee
);

CREATE TABLE PessoalCentrosCusto (             -- cost centres a manager sees
    NumeroEmpregado integer NOT NULL,
    CentroCusto     text    NOT NULL,
    PRIMARY KEY (NumeroEmpregado, CentroCusto)
);

CREATE TABLE CentroCusto (
    CentroCusto text PRIMARY KEY,
    Descricao   text
);

CREATE TABLE Categorias (
    Categoria         text PRIMARY KEY,
    Descricao         text,
    HorasTurnosMes    numeric,
    HorasTurnosSemana numeric
);

CREATE TABLE Oficinas (
    Oficina   text PRIMARY KEY,
    Descricao text
);

CREATE TABLE Feriados (                        -- holidays (library: LerFeriados)
    Data      timestamp PRIMARY KEY,
    Descricao text
);

CREATE TABLE HorasEmpregado (                  -- TipoHora 0 normal hours, 1 absence, 2/3 overtime, 6 hour-bank balance
    TipoHora          integer   NOT NULL,
    NumeroEmpregado   integer   NOT NULL,
    DataInicio        timestamp NOT NULL,
    Data              timestamp,
    DataFim           timestamp,
    Horas             timestamp,
    HorasNormais      timestamp,
    CodigoFalta       integer,
    CodigoExtra       integer,
    JustificacaoExtra integer,
    ConfirmacaoFalta  integer,
    Validado          integer,                 -- -1 validated, 0 not, 2 written by the web pages
    UnidadeTempo      text,                    -- '0' hours, '1' days, '2' shifts
    Sinal             integer,
    RegistadoPor      integer,
    RegistadoEm       timestamp,
    -- read by the pages, never written by them: derived from Data and Horas
    Ano               integer GENERATED ALWAYS AS (extract(year FROM Data)::integer) STORED,
    Mes               integer GENERATED ALWAYS AS (extract(month FROM Data)::integer) STORED,
    Minutos           integer GENERATED ALWAYS AS (floor(extract(epoch FROM Horas - timestamp '1899-12-30') / 60)::integer) STORED,
    Dias              integer GENERATED ALWAYS AS (1) STORED,   -- one row per day
    PRIMARY KEY (TipoHora, NumeroEmpregado, DataInicio)
);

CREATE TABLE HorasEmpregadoMesPrevisto (       -- expected hours/shifts per employee and month
    NumeroEmpregado     integer NOT NULL,
    Ano                 integer NOT NULL,
    Mes                 integer NOT NULL,
    HorasMes            numeric,
    TurnosMes           numeric,
    FolgaPrimeiraSemana integer,
    FolgaUltimaSemana   integer,
    RegistadoPor        integer,
    RegistadoEm         timestamp,
    PRIMARY KEY (NumeroEmpregado, Ano, Mes)
);

CREATE TABLE DiasProcEmpregado (               -- processed days, written by the processing program
    NumeroEmpregado    integer   NOT NULL,
    Inicio             timestamp NOT NULL,
    DiaDeSemana        integer,                -- 1 Sunday .. 7 Saturday, -1 holiday, -3 eve of holiday
    Horario            integer,
    HorarioDiaTrabalho integer,
    Horario2           integer,                -- 0 none
    Horario3           integer,                -- 0 none
    RegistosDia        integer,
    PRIMARY KEY (NumeroEmpregado, Inicio)
);

CREATE TABLE Ponto (                           -- clock punches
    NumeroEmpregado integer   NOT NULL,
    Data            timestamp,
    DataHora        timestamp NOT NULL,
    DataHoraHorario timestamp,
    Manual          integer,
    Anulado         integer,                   -- -1 cancelled
    PRIMARY KEY (NumeroEmpregado, DataHora)
);

CREATE TABLE Horarios (
    Horario                    integer PRIMARY KEY,
    Descricao                  text,
    Abreviatura                text,
    CorTexto                   integer,        -- RGB long
    CorFundo                   integer,
    TipoHorario                integer,
    UnidadeTempo               text,
    HorasTurno                 timestamp,
    ToleranciaDia              timestamp,
    HoraInicioDia              timestamp,
    HoraFimDia                 timestamp,
    IntervaloActualizarHorario timestamp,
    InicioFimDiaAutomatico     integer,
    TipoActualizacaoHorario    integer,
    HorasSemanais              text,           -- written as quoted text
    MaximoBHMensal             timestamp
);

CREATE TABLE HorariosPeriodos (                -- several periods per schedule and weekday
    Horario          integer NOT NULL,
    DiaDeSemana      integer NOT NULL,
    TipoPeriodo      integer NOT NULL,         -- 1 working period
    HoraInicio       timestamp,
    DiaInicio        integer,
    ToleranciaInicio timestamp,
    HoraFim          timestamp,
    DiaFim           integer,
    ToleranciaFim    timestamp,
    MinimoHoras      timestamp,
    MaximoHoras      timestamp
);

CREATE TABLE HorariosTiposPeriodos (
    TipoPeriodo integer PRIMARY KEY,
    Descricao   text
);

CREATE TABLE HorarioEmpregado (
    NumeroEmpregado integer   NOT NULL,
    DataVigor       timestamp NOT NULL,
    Horario         integer,
    Turno           integer,
    PRIMARY KEY (NumeroEmpregado, DataVigor)
);

CREATE TABLE Turnos (
    Turno     integer PRIMARY KEY,
    Descricao text
);

CREATE TABLE TurnoData (
    Turno      integer   NOT NULL,
    DataInicio timestamp NOT NULL,
    DataFim    timestamp,
    Horario    integer,
    PRIMARY KEY (Turno, DataInicio)
);

CREATE TABLE Faltas (                          -- absence codes
    CodigoFalta    integer PRIMARY KEY,
    Descricao      text,
    Abreviatura    text,
    Compensacao    integer,
    TipoFalta      integer,                    -- 3 holidays (ferias), 4 compensation, 14 sick leave
    ServicoExterno integer,
    UnidadeTempo   text,
    Prevista       integer,
    Web            integer
);

CREATE TABLE Atrasos (                          -- late-arrival rules
    CodigoFalta     integer PRIMARY KEY,
    AposCodigoFalta integer,
    CodigoExtra     integer,
    TipoAtraso      integer,                    -- 0 entry, 1 exit
    AtrasoDe        timestamp,
    AtrasoAte       timestamp,
    TempoExtra      timestamp,
    CreditoMensal   integer,                    -- minutes
    JustificacaoExtra integer,
    Activo          integer,
    LimiteHorasFalta numeric,
    PercentagemPenalizacao numeric,
    ArredondarPara  timestamp,
    ArredondarDepoisDe timestamp,
    LimiteSuperiorTempoFalta timestamp
);

CREATE TABLE EspecialidadesEscaloes (          -- overtime codes
    Escalao                          integer PRIMARY KEY,
    Descricao                        text,
    Abreviatura                      text,
    Compensacao                      integer,
    ControloExtras                   integer,
    PercentagemBH                    numeric,
    CodigoBancoHoras                 integer,
    LimiteHorasTransferirMesSeguinte numeric,
    Web                              integer
);

CREATE TABLE JustificacaoExtras (
    JustificacaoExtra  integer PRIMARY KEY,
    Descricao          text,
    Filtro             integer,                -- -1 marks the compensation row
    Valor              integer,
    MesesPeriodicidade integer,
    TipoHora           integer
);

CREATE TABLE CaracteristicasGrupos (
    Codigo      integer PRIMARY KEY,
    TipoObjecto integer
);

CREATE TABLE CaracteristicasTipo (
    CodigoCaracteristica integer PRIMARY KEY,
    Grupo                integer
);

CREATE TABLE CaracteristicasTipoTabelas (
    Contador             integer PRIMARY KEY,
    CodigoCaracteristica integer,
    Descricao            text
);

CREATE TABLE MesesAberturaFecho (              -- accounting periods (library: ValidaMesAberto)
    Ano        integer NOT NULL,
    Mes        integer NOT NULL,
    Situacao   integer,                        -- 2 closed
    Abertura   timestamp,
    DataInicio timestamp,
    DataFim    timestamp,
    PRIMARY KEY (Ano, Mes)
);

CREATE TABLE Objectos (
    IdObjecto   integer PRIMARY KEY,
    Descricao   text,
    TipoObjecto integer,
    Localizacao text,
    Numero      integer
);

CREATE TABLE ObjectosImagens (                 -- notes and attached files
    IdObjecto    integer NOT NULL,
    Contador     integer NOT NULL,
    TipoImagem   integer,
    Data         timestamp,
    Imagem       bytea,
    NomeFicheiro text,
    Memo         text,
    PRIMARY KEY (IdObjecto, Contador)
);

CREATE TABLE CabecalhosRodapes (               -- report logo
    Codigo        integer PRIMARY KEY,
    ObjectoStream bytea
);

CREATE TABLE CoresGrelha (
    Codigo    integer PRIMARY KEY,
    Descricao text,
    Cor       integer DEFAULT 0
);

-- Options, filters, configuration -----------------------------------------------------------

CREATE TABLE Opcoes (
    Opcao     integer PRIMARY KEY,
    Descricao text
);

CREATE TABLE OpcoesCampos (
    Opcao             integer NOT NULL,
    Campo             text    NOT NULL,
    Descricao         text,
    Tipo              integer,                 -- 0 text, 1 number, 2 date
    Ocultar           integer,
    NumOrdem          integer,
    InserirDescontoBH integer,
    LookupSQL         text,
    LookupSQL1        text,
    PRIMARY KEY (Opcao, Campo)
);

CREATE TABLE OpcoesCamposCategoria (
    Opcao             integer NOT NULL,
    Categoria         text    NOT NULL,
    Campo             text    NOT NULL,
    Descricao         text,
    Ocultar           integer,
    NumOrdem          integer,
    InserirDescontoBH integer,
    PRIMARY KEY (Opcao, Categoria, Campo)
);

CREATE TABLE OpcoesFiltros (
    Filtro          integer PRIMARY KEY,
    Opcao           integer,
    Descricao       text,
    FiltroDefault   integer,
    Web             boolean,                   -- a bit on SQL Server: pages write -1/0, test <> -1, show "True"
    NumeroEmpregado integer,                   -- NULL or 0: shared
    Ordenacao       text
);

CREATE TABLE OpcoesFiltrosDefault (
    Filtro          integer NOT NULL,
    NumeroEmpregado integer,
    Opcao           integer
);

CREATE TABLE OpcoesFiltrosLinhas (
    Filtro      integer NOT NULL,
    Contador    integer NOT NULL,
    Opcao       integer,
    Campo       text,
    Condicao    integer,
    Valor       text,                          -- '?' asks the user
    Parenteses1 text,
    Parenteses2 text,
    Conjuncao   integer,
    PRIMARY KEY (Filtro, Contador)
);

CREATE TABLE OpcoesFiltrosLinhasValores (      -- per user: values typed for a filter, grid settings
    Filtro            integer NOT NULL,
    NumeroEmpregado   integer NOT NULL,
    Contador          integer,
    Campo             text,
    Valor             text,
    LinhasPagina      integer,
    PaginacaoPosicao  integer,
    PaginacaoTipo     integer,
    Grelha            integer,
    Visualizacao      integer,
    FiltroDefault     integer,
    PesquisarCampo    integer,
    DiasPonto         integer,
    VisualizarTotais  integer,
    OcultarRepeticoes integer,
    Form              text
);

CREATE TABLE FixaFiltrosOperadores (
    Codigo    integer PRIMARY KEY,
    Descricao text
);

CREATE TABLE FixaFiltrosCondicoes (
    Codigo    integer PRIMARY KEY,
    Descricao text
);

CREATE TABLE FixaOpcoesMenus (
    OpcaoMenu    integer PRIMARY KEY,
    LinhasPagina integer
);

CREATE TABLE sisBarrasMenusSubOpcoes (
    OpcaoMenu integer,
    Ocultar   integer
);

CREATE TABLE sisConfiguracaoGeral (            -- one row, Codigo 1
    Codigo                      integer PRIMARY KEY,
    NomeEmpresa                 text,
    ImprimirLogo                integer,
    Aplicacao                   text,
    VersaoBase                  numeric,
    ProcessamentoVesperaFeriado integer,
    OcultarHorasWeb             integer,
    OcultarSaldoWeb             integer,
    OcultarExtrasFaltasWeb      integer,
    DataInicioProcessamento     timestamp,
    MaxPontosDia                integer
);

CREATE TABLE sisConfiguracaoRelogios (
    Separador         text,
    Activo            integer,
    DataUltimaRecolha timestamp
);

CREATE TABLE sisEventos (                      -- requests queued for the processing program
    Contador          integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
    Opcao             integer,
    TipoEvento        integer,
    RegistadoPor      integer,
    DataHora          timestamp,
    Filtro1           text,
    Filtro2           text,
    EmpregadoInicial  integer,
    EmpregadoFinal    integer,
    DataInicio        timestamp,
    DataFim           timestamp,
    Parametro1        text,
    Parametro2        text,
    Situacao          text
);

CREATE TABLE logUtilizadores (                 -- the user's last row gives the language suffix
    Contador        integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
    NumeroEmpregado integer,
    DataHora        timestamp DEFAULT localtimestamp,
    Idioma          text
);

CREATE TABLE logErros (                        -- library: RegistaErro
    Contador        integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
    DataHora        timestamp DEFAULT localtimestamp,
    NumeroEmpregado integer,
    Codigo          integer,
    Origem          text,
    Mensagem        text
);

CREATE TABLE logAccoes (                       -- library: RegistaAccao
    Contador        integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
    DataHora        timestamp DEFAULT localtimestamp,
    NumeroEmpregado integer,
    Accao           text
);

CREATE TABLE Utilizadores (                    -- web sign-in: LOGON_USER -> employee
    Login           text PRIMARY KEY,
    NumeroEmpregado integer NOT NULL,
    Administrador   integer NOT NULL DEFAULT 0
);

CREATE TABLE PermissoesUtilizador (
    NumeroEmpregado integer,
    Opcao           integer,
    Executar        integer DEFAULT -1,
    Inserir         integer DEFAULT -1,
    Alterar         integer DEFAULT -1,
    Apagar          integer DEFAULT -1,
    Pessoal         integer DEFAULT 0,
    NotPessoal      integer DEFAULT 0,
    Valor           text,
    PRIMARY KEY (NumeroEmpregado, Opcao)
);

CREATE TABLE FixaCores (
    ID        integer PRIMARY KEY,             -- KnownColor value
    Cor       text,
    Descricao text,
    Codigo    integer,                         -- RGB long
    Activa    integer DEFAULT -1             -- the page seeds colours without it, then lists the active ones
);

CREATE TABLE FixaDiasSemana (
    Dia       integer PRIMARY KEY,
    Descricao text,
    Activo    integer
);

CREATE TABLE FixaTipoHorario (
    TipoHorario integer PRIMARY KEY,
    Descricao   text
);

CREATE TABLE FixaTiposHora (
    TipoHora integer PRIMARY KEY,
    Horas    timestamp,
    Meses    integer
);

CREATE TABLE FixaUnidadesTempo (
    UnidadeTempo text PRIMARY KEY,
    Descricao    text
);

CREATE TABLE FixaSubsidios (
    TipoSubsidio integer PRIMARY KEY,
    Descricao    text,
    Activo       integer
);

CREATE TABLE FixaEstadoCivil (
    CodigoEstadoCivil integer PRIMARY KEY,
    Descricao         text
);

CREATE TABLE CodigosPostais (
    Codigo    text PRIMARY KEY,
    Descricao text
);

-- Imports ----------------------------------------------------------------------------------

CREATE TABLE FixaImportacaoTabelas (           -- Tabela is a table name the pages put in SQL
    Opcao        integer NOT NULL,
    CodigoTabela integer NOT NULL,
    Tabela       text,
    Descricao    text,
    PRIMARY KEY (Opcao, CodigoTabela)
);

CREATE TABLE FixaImportacaoCampos (
    Opcao        integer NOT NULL,
    CodigoTabela integer NOT NULL,
    Campo        text    NOT NULL,
    Descricao    text,
    Chave        integer,
    Tipo         integer,
    PRIMARY KEY (Opcao, CodigoTabela, Campo)
);

CREATE TABLE ImportacaoTabelas (
    Opcao             integer NOT NULL,
    CodigoTabela      integer NOT NULL,
    NumeroFicheiro    integer NOT NULL,
    DescricaoFicheiro text,
    Ordem             integer,
    Separador         text,
    Condicao          text,
    Sql               text,
    PRIMARY KEY (Opcao, CodigoTabela, NumeroFicheiro)
);

CREATE TABLE ImportacaoCampos (
    Opcao          integer NOT NULL,
    CodigoTabela   integer NOT NULL,
    NumeroFicheiro integer NOT NULL,
    Campo          text    NOT NULL,
    Ordem          integer,
    Dados          text,
    Valor          text,
    PRIMARY KEY (Opcao, CodigoTabela, NumeroFicheiro, Campo)
);

-- Accounts ("meios materiais": items, accounts, receipts and expenses) ---------------------

CREATE TABLE MeiosMateriais (
    CodigoMaterial    text PRIMARY KEY,
    Descricao         text,
    CodigoTipo        integer,
    CodigoEstrutura   text,
    Unidades          integer,
    ImprimirEtiquetas integer
);

CREATE TABLE MeiosMateriaisTipos (
    CodigoTipo integer PRIMARY KEY,
    Descricao  text
);

CREATE TABLE MeiosMateriaisEstrutura (
    Codigo     text PRIMARY KEY,               -- '01'..'11'
    Nivel      integer,
    Descricao  text,
    CodigoTipo integer,
    CodigoPai  text
);

CREATE TABLE UnidadesMovimentacao (
    Codigo    integer PRIMARY KEY,
    Descricao text
);

CREATE TABLE Localizacoes (
    Localizacao text PRIMARY KEY,
    Descricao   text,
    TipoArmazem integer                        -- 10 bank account
);

CREATE TABLE LocalizacoesArmazensTipos (
    TipoArmazem integer PRIMARY KEY,
    Descricao   text
);

CREATE TABLE Moedas (
    Moeda        text PRIMARY KEY,
    Descricao    text,
    Simbolo      text,
    MoedaDefault integer
);

CREATE TABLE TaxasIva (
    TaxaIva   numeric PRIMARY KEY,
    Descricao text
);

CREATE TABLE MeiosMateriaisEntradas (
    Entrada         integer NOT NULL,
    Armazem         text    NOT NULL,
    TipoEntrada     integer,
    Data            timestamp,
    NumeroEmpregado integer,
    IdObjecto       integer,
    PRIMARY KEY (Entrada, Armazem)
);

CREATE TABLE MeiosMateriaisEntradasLinhas (
    Entrada             integer NOT NULL,
    Armazem             text    NOT NULL,
    Contador            integer NOT NULL,
    CodigoMaterial      text,
    Data                timestamp,
    Preco               numeric,
    Quantidade          numeric,
    UnidadeMovimentacao integer,
    PRIMARY KEY (Entrada, Armazem, Contador)
);

CREATE TABLE MeiosMateriaisSaidas (
    Saida           integer NOT NULL,
    Armazem         text    NOT NULL,
    TipoSaida       integer,
    Data            timestamp,
    NumeroEmpregado integer,
    IdObjecto       integer,
    PRIMARY KEY (Saida, Armazem)
);

CREATE TABLE MeiosMateriaisSaidasLinhas (
    Saida               integer NOT NULL,
    Armazem             text    NOT NULL,
    CodigoMaterial      text,
    Data                timestamp,
    Preco               numeric,
    Quantidade          numeric,
    UnidadeMovimentacao integer
);

-- Movimentos.10 creates this table when TemCampo does not find it.
CREATE TABLE MeiosMateriaisConversaoCodigos (
    Tipo            smallint NOT NULL,
    CodigoExterno   text     NOT NULL,
    CodigoMaterial  text REFERENCES MeiosMateriais (CodigoMaterial) ON UPDATE CASCADE ON DELETE CASCADE,
    NumeroEmpregado integer REFERENCES Pessoal (NumeroEmpregado) ON UPDATE CASCADE ON DELETE CASCADE,
    PRIMARY KEY (Tipo, CodigoExterno)
);

-- Movimentos.4 adds Preco when TemCampo does not find it; nothing else of it is used.
CREATE TABLE MeiosMateriaisRequisicoesLinhas (
    Preco double precision
);

CREATE TABLE FixaMeiosMateriaisEntradasTipos (
    TipoEntrada integer PRIMARY KEY,           -- 10 forecasts, 11 annual report
    Descricao   text
);

CREATE TABLE FixaMeiosMateriaisSaidasTipos (
    TipoSaida integer PRIMARY KEY,
    Descricao text,
    Activo    integer
);

-- Filled by the processing program: allowances per employee and day (columns S_<code> added
-- by it when it has any).
CREATE TABLE qryPontoRefCruzadaSubsidios (
    NumeroEmpregadoS integer,
    DataS            timestamp
);

-- dbo functions -----------------------------------------------------------------------------

-- Minutes in a duration stored on the 1899-12-30 base.
CREATE FUNCTION minutos(timestamp) RETURNS integer
    LANGUAGE sql IMMUTABLE AS $$ SELECT floor(extract(epoch FROM $1 - timestamp '1899-12-30') / 60)::integer $$;

-- Weekday name for DatePart(dw, ...) (1 Sunday .. 7 Saturday).
CREATE FUNCTION dbo.DiaSemana(integer) RETURNS text LANGUAGE sql IMMUTABLE AS $$
    SELECT (ARRAY['Domingo','Segunda-feira','Terça-feira','Quarta-feira','Quinta-feira','Sexta-feira','Sábado'])[$1] $$;

-- The employee's number when he is on holidays (absence of TipoFalta 3) that day, else NULL.
CREATE FUNCTION dbo.Ferias(integer, timestamp) RETURNS integer LANGUAGE sql STABLE AS $$
    SELECT $1 WHERE EXISTS (SELECT 1 FROM HorasEmpregado JOIN Faltas ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta
                            WHERE HorasEmpregado.TipoHora = 1 AND HorasEmpregado.NumeroEmpregado = $1
                              AND HorasEmpregado.Data = $2 AND Faltas.TipoFalta = 3) $$;

-- Working periods of a schedule on a weekday, as 'HH:mm<sep>HH:mm' joined by <sep>
-- (e.g. '09:00-13:00-14:00-18:00'); NULL when the schedule has none that day.
CREATE FUNCTION dbo.HorarioIniRefFim(integer, integer, text) RETURNS text LANGUAGE sql STABLE AS $$
    SELECT string_agg(to_char(HoraInicio, 'HH24:MI') || $3 || to_char(HoraFim, 'HH24:MI'), $3
                      ORDER BY DiaInicio, HoraInicio)
    FROM HorariosPeriodos WHERE Horario = $1 AND DiaDeSemana = $2 AND TipoPeriodo = 1 $$;

-- Expected shifts (hours for hour-based staff) of the month rows in [start, end], summed over
-- the employees of a cost centre whose cost centre matches the LIKE pattern of argument 2.
CREATE FUNCTION dbo.HorarioTeoricoCentroCusto(text, text, timestamp, timestamp) RETURNS numeric
    LANGUAGE sql STABLE AS $$
    SELECT coalesce(sum(coalesce(m.TurnosMes, m.HorasMes)), 0)
    FROM HorasEmpregadoMesPrevisto m JOIN Pessoal p ON p.NumeroEmpregado = m.NumeroEmpregado
    WHERE p.CentroCusto = $1 AND p.CentroCusto LIKE $2
      AND m.Ano * 12 + m.Mes BETWEEN extract(year FROM $3) * 12 + extract(month FROM $3)
                                 AND extract(year FROM $4) * 12 + extract(month FROM $4) $$;

-- The same for the employees of a cost centre and category.
CREATE FUNCTION dbo.HorarioTeoricoCategoria(text, text, timestamp, timestamp) RETURNS numeric
    LANGUAGE sql STABLE AS $$
    SELECT coalesce(sum(coalesce(m.TurnosMes, m.HorasMes)), 0)
    FROM HorasEmpregadoMesPrevisto m JOIN Pessoal p ON p.NumeroEmpregado = m.NumeroEmpregado
    WHERE p.CentroCusto = $1 AND p.Categoria = $2
      AND m.Ano * 12 + m.Mes BETWEEN extract(year FROM $3) * 12 + extract(month FROM $3)
                                 AND extract(year FROM $4) * 12 + extract(month FROM $4) $$;

-- ViewRelatorioAnual's T-SQL functions: names of the owners (distinct NumeroEmpregado, lowest
-- first, stopping at the first one not > 0) of type 0/11 movements of an item in the dates,
-- joined by ' ; ' and cut at 100 characters.
CREATE FUNCTION dbo.NomeCondominos(p_tipo text, p_codigo text, p_ini date, p_fim date) RETURNS varchar(100)
    LANGUAGE plpgsql STABLE AS $$
DECLARE r text; n integer; i integer := 0;
BEGIN
    FOR n IN SELECT DISTINCT NumeroEmpregado FROM (
                 SELECT e.NumeroEmpregado FROM MeiosMateriaisEntradasLinhas l JOIN MeiosMateriaisEntradas e
                     ON l.Armazem = e.Armazem AND l.Entrada = e.Entrada
                 WHERE p_tipo = 'E' AND l.CodigoMaterial = p_codigo AND e.TipoEntrada IN (0, 11)
                   AND l.Data >= p_ini AND l.Data <= p_fim
                 UNION ALL
                 SELECT s.NumeroEmpregado FROM MeiosMateriaisSaidasLinhas l JOIN MeiosMateriaisSaidas s
                     ON l.Armazem = s.Armazem AND l.Saida = s.Saida
                 WHERE p_tipo = 'S' AND l.CodigoMaterial = p_codigo AND s.TipoSaida IN (0, 11)
                   AND l.Data >= p_ini AND l.Data <= p_fim) x
             ORDER BY NumeroEmpregado NULLS FIRST
    LOOP
        EXIT WHEN NOT coalesce(n > 0, false);
        r := CASE WHEN i > 0 THEN r || ' ; ' || (SELECT Nome FROM Pessoal WHERE NumeroEmpregado = n)
                  ELSE (SELECT Nome FROM Pessoal WHERE NumeroEmpregado = n) END;
        r := left(r, 100);
        i := i + 1;
    END LOOP;
    RETURN r;
END $$;

CREATE FUNCTION dbo.NomeCondominosEntradas(text, date, date) RETURNS varchar(100)
    LANGUAGE sql STABLE AS $$ SELECT dbo.NomeCondominos('E', $1, $2, $3) $$;
CREATE FUNCTION dbo.NomeCondominosSaidas(text, date, date) RETURNS varchar(100)
    LANGUAGE sql STABLE AS $$ SELECT dbo.NomeCondominos('S', $1, $2, $3) $$;

-- Views -------------------------------------------------------------------------------------

-- Normal hours per employee and day with the expected minutes of the day's schedules (the
-- pages build the same SELECT inline under this name).
CREATE VIEW qryHorasNormaisMinutos AS
SELECT Pessoal.CentroCusto, Pessoal.Categoria, HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data,
       HorasEmpregado.UnidadeTempo,
       (SELECT count(HorariosPeriodos.Horario) FROM HorariosPeriodos
         WHERE HorariosPeriodos.TipoPeriodo = 1 AND HorariosPeriodos.MinimoHoras > '1899-12-30'
           AND HorariosPeriodos.DiaDeSemana = DiasProcEmpregado.DiaDeSemana
           AND HorariosPeriodos.Horario IN (DiasProcEmpregado.HorarioDiaTrabalho, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) AS NumeroHorarios,
       HorasEmpregado.Horas, abs(minutos(HorasEmpregado.Horas)) AS MinutosEfectuados,
       HorasEmpregado.HorasNormais, abs(minutos(HorasEmpregado.HorasNormais)) AS MinutosEfectuadosNormais,
       (SELECT sum(abs(minutos(HorariosPeriodos.MinimoHoras))) FROM HorariosPeriodos
         WHERE HorariosPeriodos.TipoPeriodo = 1 AND HorariosPeriodos.DiaDeSemana = DiasProcEmpregado.DiaDeSemana
           AND HorariosPeriodos.Horario IN (DiasProcEmpregado.Horario, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) AS MinutosPrevistos,
       (SELECT abs(minutos(Horarios.HorasTurno)) FROM Horarios WHERE Horarios.Horario = DiasProcEmpregado.Horario) AS MinutosTurno,
       (SELECT abs(minutos(Horarios.ToleranciaDia)) FROM Horarios WHERE Horarios.Horario = DiasProcEmpregado.Horario) AS MinutosToleranciaDia,
       coalesce(HorasEmpregado.Validado, 0) AS Validado,
       (SELECT CASE WHEN HorasEmpregado.UnidadeTempo = '2' THEN m.TurnosMes ELSE m.HorasMes END FROM HorasEmpregadoMesPrevisto m
         WHERE m.NumeroEmpregado = HorasEmpregado.NumeroEmpregado AND m.Ano = HorasEmpregado.Ano AND m.Mes = HorasEmpregado.Mes) AS HorasTurnosMes,
       coalesce((SELECT HorariosPeriodos.Horario FROM HorariosPeriodos
                  WHERE HorariosPeriodos.TipoPeriodo = 1 AND HorariosPeriodos.MinimoHoras > '1899-12-30'
                    AND HorariosPeriodos.DiaDeSemana = -1 AND HorariosPeriodos.Horario = DiasProcEmpregado.Horario LIMIT 1), 0) AS HorarioEmFeriado,
       (SELECT coalesce(max(m.FolgaPrimeiraSemana), 0) FROM HorasEmpregadoMesPrevisto m
         WHERE m.NumeroEmpregado = HorasEmpregado.NumeroEmpregado AND m.Ano = HorasEmpregado.Ano AND m.Mes = HorasEmpregado.Mes) AS FolgaPrimeiraSemana,
       (SELECT coalesce(max(m.FolgaUltimaSemana), 0) FROM HorasEmpregadoMesPrevisto m
         WHERE m.NumeroEmpregado = HorasEmpregado.NumeroEmpregado AND m.Ano = HorasEmpregado.Ano AND m.Mes = HorasEmpregado.Mes) AS FolgaUltimaSemana
FROM Pessoal
JOIN HorasEmpregado ON Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado
JOIN DiasProcEmpregado ON DiasProcEmpregado.NumeroEmpregado = HorasEmpregado.NumeroEmpregado AND DiasProcEmpregado.Inicio = HorasEmpregado.Data
WHERE HorasEmpregado.NumeroEmpregado >= 1 AND HorasEmpregado.TipoHora = 0 AND HorasEmpregado.UnidadeTempo IS NOT NULL;

-- Planned absences (codes marked Prevista).
CREATE VIEW qryHorasEmpregadoFaltasPrevistas AS
SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.CodigoFalta
FROM HorasEmpregado JOIN Faltas ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta
WHERE HorasEmpregado.TipoHora = 1 AND Faltas.Prevista <> 0;

-- The schedule row in force today for each employee.
CREATE VIEW qryHorarioEmpregadoDataVigor AS
SELECT NumeroEmpregado, max(DataVigor) AS DataVigor
FROM HorarioEmpregado WHERE DataVigor <= localtimestamp GROUP BY NumeroEmpregado;

-- Punches of a day side by side ("1".."20" = HH:mm in time order), per employee, day and
-- cancelled state, with the day's worked hours (Horas) and its difference from the expected
-- minutes of the day's schedules (Saldo, Sinal -1 when short).
CREATE VIEW qryPontoRefCruzada AS
SELECT p.NumeroEmpregado, Pessoal.Nome, Pessoal.CentroCusto, Pessoal.Categoria, p.Data, p.Anulado,
       max(p.Hora) FILTER (WHERE p.n = 1) AS "1",   max(p.Hora) FILTER (WHERE p.n = 2) AS "2",
       max(p.Hora) FILTER (WHERE p.n = 3) AS "3",   max(p.Hora) FILTER (WHERE p.n = 4) AS "4",
       max(p.Hora) FILTER (WHERE p.n = 5) AS "5",   max(p.Hora) FILTER (WHERE p.n = 6) AS "6",
       max(p.Hora) FILTER (WHERE p.n = 7) AS "7",   max(p.Hora) FILTER (WHERE p.n = 8) AS "8",
       max(p.Hora) FILTER (WHERE p.n = 9) AS "9",   max(p.Hora) FILTER (WHERE p.n = 10) AS "10",
       max(p.Hora) FILTER (WHERE p.n = 11) AS "11", max(p.Hora) FILTER (WHERE p.n = 12) AS "12",
       max(p.Hora) FILTER (WHERE p.n = 13) AS "13", max(p.Hora) FILTER (WHERE p.n = 14) AS "14",
       max(p.Hora) FILTER (WHERE p.n = 15) AS "15", max(p.Hora) FILTER (WHERE p.n = 16) AS "16",
       max(p.Hora) FILTER (WHERE p.n = 17) AS "17", max(p.Hora) FILTER (WHERE p.n = 18) AS "18",
       max(p.Hora) FILTER (WHERE p.n = 19) AS "19", max(p.Hora) FILTER (WHERE p.n = 20) AS "20",
       d.Horas,
       timestamp '1899-12-30' + abs(d.Minutos - d.Previstos) * interval '1 minute' AS Saldo,
       CASE WHEN d.Minutos < d.Previstos THEN -1 WHEN d.Minutos IS NOT NULL THEN 1 END AS Sinal
FROM (SELECT NumeroEmpregado, Data, coalesce(Anulado, 0) AS Anulado, to_char(DataHora, 'HH24:MI') AS Hora,
             row_number() OVER (PARTITION BY NumeroEmpregado, Data, coalesce(Anulado, 0) ORDER BY DataHora) AS n
      FROM Ponto) p
JOIN Pessoal ON Pessoal.NumeroEmpregado = p.NumeroEmpregado
LEFT JOIN LATERAL (
    SELECT h.Horas, minutos(h.Horas) AS Minutos,
           coalesce((SELECT sum(minutos(hp.MinimoHoras)) FROM DiasProcEmpregado dp JOIN HorariosPeriodos hp
                        ON hp.Horario IN (dp.Horario, dp.Horario2, dp.Horario3) AND hp.DiaDeSemana = dp.DiaDeSemana AND hp.TipoPeriodo = 1
                     WHERE dp.NumeroEmpregado = p.NumeroEmpregado AND dp.Inicio = p.Data), 0) AS Previstos
    FROM HorasEmpregado h WHERE h.TipoHora = 0 AND h.NumeroEmpregado = p.NumeroEmpregado AND h.Data = p.Data
    LIMIT 1) d ON true
GROUP BY p.NumeroEmpregado, Pessoal.Nome, Pessoal.CentroCusto, Pessoal.Categoria, p.Data, p.Anulado, d.Horas, d.Minutos, d.Previstos;

-- The same without cancelled punches (the pages read it with Top 1 per day).
CREATE VIEW qryPontoRefCruzada2 AS
SELECT NumeroEmpregado, Data, Anulado, "1", "2", "3", "4", "5", "6", "7", "8" FROM qryPontoRefCruzada WHERE Anulado <> -1;

-- Day totals of the punch grid, in minutes.
CREATE VIEW qryTotaisRefCruzada AS
SELECT NumeroEmpregado, Nome, CentroCusto, Categoria, Data,
       minutos(Horas) AS MinutosDia, minutos(Saldo) AS MinutosSaldoDia, Sinal
FROM qryPontoRefCruzada WHERE Anulado <> -1;

-- TotalFaltasAnual creates these two when TemCampo does not find the first.
CREATE VIEW qryTotalFaltasAnoOcorrencias AS
SELECT HorasEmpregado.NumeroEmpregado, extract(year FROM HorasEmpregado.Data)::integer AS Ano,
       HorasEmpregado.CodigoFalta, Faltas.Compensacao, count(HorasEmpregado.Horas) AS TotalAno
FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta
WHERE HorasEmpregado.NumeroEmpregado >= 1 AND HorasEmpregado.TipoHora = 1
GROUP BY HorasEmpregado.NumeroEmpregado, extract(year FROM HorasEmpregado.Data), HorasEmpregado.CodigoFalta, Faltas.Compensacao;

CREATE VIEW qryControloFaltasAnualOcorrencias AS
SELECT FO.NumeroEmpregado, FO.Nome, FO.Ano, FO.CodigoFalta, FO.DescFalta, FO.CentroCusto, FO.TotalAno,
       count(FO.TotalMes) FILTER (WHERE FO.Mes = 1) AS "1",   count(FO.TotalMes) FILTER (WHERE FO.Mes = 2) AS "2",
       count(FO.TotalMes) FILTER (WHERE FO.Mes = 3) AS "3",   count(FO.TotalMes) FILTER (WHERE FO.Mes = 4) AS "4",
       count(FO.TotalMes) FILTER (WHERE FO.Mes = 5) AS "5",   count(FO.TotalMes) FILTER (WHERE FO.Mes = 6) AS "6",
       count(FO.TotalMes) FILTER (WHERE FO.Mes = 7) AS "7",   count(FO.TotalMes) FILTER (WHERE FO.Mes = 8) AS "8",
       count(FO.TotalMes) FILTER (WHERE FO.Mes = 9) AS "9",   count(FO.TotalMes) FILTER (WHERE FO.Mes = 10) AS "10",
       count(FO.TotalMes) FILTER (WHERE FO.Mes = 11) AS "11", count(FO.TotalMes) FILTER (WHERE FO.Mes = 12) AS "12"
FROM (SELECT HorasEmpregado.NumeroEmpregado, Pessoal.Nome,
             extract(year FROM HorasEmpregado.Data)::integer AS Ano, extract(month FROM HorasEmpregado.Data)::integer AS Mes,
             HorasEmpregado.CodigoFalta, Faltas.Descricao AS DescFalta, Pessoal.CentroCusto,
             (SELECT sum(t.TotalAno) FROM qryTotalFaltasAnoOcorrencias t
               WHERE t.NumeroEmpregado = HorasEmpregado.NumeroEmpregado AND t.CodigoFalta = HorasEmpregado.CodigoFalta
                 AND t.Ano = extract(year FROM HorasEmpregado.Data)) AS TotalAno,
             count(HorasEmpregado.Horas) AS TotalMes
      FROM Pessoal JOIN HorasEmpregado ON Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado
      LEFT JOIN Faltas ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta
      WHERE HorasEmpregado.TipoHora = 1 AND HorasEmpregado.NumeroEmpregado >= 1
      GROUP BY HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, HorasEmpregado.DataInicio,
               HorasEmpregado.CodigoFalta, Faltas.Descricao, Pessoal.CentroCusto) AS FO
GROUP BY FO.NumeroEmpregado, FO.Nome, FO.Ano, FO.CodigoFalta, FO.DescFalta, FO.CentroCusto, FO.TotalAno;

-- Overtime and absence minutes per employee and day, one column per code abbreviation:
-- qryPontoRefCruzadaExtras.E_<abbreviation>, qryPontoRefCruzadaFaltas.F_<abbreviation>. The
-- columns follow the codes, so the views are rebuilt whenever a code table changes. A name
-- that is a plain identifier is stored in lower case, any other exactly as written (the
-- pages write [E_x]).
CREATE FUNCTION qryCruzadasRecriar() RETURNS trigger LANGUAGE plpgsql SECURITY DEFINER
    SET search_path = public, dbo, tsql, pg_catalog AS $$
DECLARE
    v record;
    cols text;
BEGIN
    FOR v IN SELECT * FROM (VALUES
        ('qryPontoRefCruzadaExtras', 'E_', 'EspecialidadesEscaloes', 'Escalao', 'CodigoExtra', '2,3', 'E'),
        ('qryPontoRefCruzadaFaltas', 'F_', 'Faltas', 'CodigoFalta', 'CodigoFalta', '1', 'F')) AS t(vista, prefixo, tabela, chave, coluna, tipos, sufixo)
    LOOP
        SELECT string_agg(pg_catalog.format('sum(minutos(h.Horas)) FILTER (WHERE c.Abreviatura = %L) AS %I', a, nome), ', ' ORDER BY nome)
          INTO cols
          FROM (SELECT min(Abreviatura) AS a, nome
                  FROM (SELECT Abreviatura, CASE WHEN v.prefixo || Abreviatura ~ '^[A-Za-z_][A-Za-z0-9_]*$'
                                                 THEN lower(v.prefixo || Abreviatura) ELSE v.prefixo || Abreviatura END AS nome
                          FROM Faltas WHERE v.tabela = 'Faltas' AND Abreviatura IS NOT NULL
                        UNION ALL
                        SELECT Abreviatura, CASE WHEN v.prefixo || Abreviatura ~ '^[A-Za-z_][A-Za-z0-9_]*$'
                                                 THEN lower(v.prefixo || Abreviatura) ELSE v.prefixo || Abreviatura END
                          FROM EspecialidadesEscaloes WHERE v.tabela = 'EspecialidadesEscaloes' AND Abreviatura IS NOT NULL) n
                 GROUP BY nome) c;
        EXECUTE pg_catalog.format('DROP VIEW IF EXISTS %s', v.vista);
        EXECUTE pg_catalog.format('CREATE VIEW %s AS SELECT h.NumeroEmpregado AS NumeroEmpregado%s, h.Data AS Data%s%s '
                       'FROM HorasEmpregado h JOIN %s c ON c.%s = h.%s WHERE h.TipoHora IN (%s) GROUP BY h.NumeroEmpregado, h.Data',
                       v.vista, v.sufixo, v.sufixo, coalesce(', ' || cols, ''), v.tabela, v.chave, v.coluna, v.tipos);
    END LOOP;
    RETURN NULL;
END $$;

CREATE TRIGGER qryCruzadasFaltas AFTER INSERT OR UPDATE OR DELETE OR TRUNCATE ON Faltas
    FOR EACH STATEMENT EXECUTE FUNCTION qryCruzadasRecriar();
CREATE TRIGGER qryCruzadasExtras AFTER INSERT OR UPDATE OR DELETE OR TRUNCATE ON EspecialidadesEscaloes
    FOR EACH STATEMENT EXECUTE FUNCTION qryCruzadasRecriar();

-- First build (a statement on an empty table fires the triggers).
DELETE FROM Faltas;
