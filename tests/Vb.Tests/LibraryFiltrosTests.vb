Imports System.Data
Imports LordaVex

' The saved-filter engine, called directly: the WHERE text the pages append, the ranges record, the line order.
Public Class LibraryFiltrosTests

    ''' <summary>
    ''' Every test starts from Db.Reset, so no rows carry over between tests. Filter 10 prompts for
    ''' all three of its lines ('?'). Filter 11 belongs to option 62. Filter 12 opens a parenthesis
    ''' on its first line, closes it on its second, and gives that second line the fixed value B'x.
    ''' </summary>
    Public Sub New()
        Db.Reset()
        Db.Exec("INSERT INTO OpcoesCampos (Opcao, Campo, Descricao, Tipo) VALUES (38, 'Descricao', 'Descrição', 0), (38, 'Ano', 'Ano', 1);
            INSERT INTO OpcoesFiltros (Filtro, Opcao, Descricao, Web) VALUES (10, 38, 'Descrição', true), (11, 62, 'Centro Custo', true), (12, 38, 'Grupo', true);
            INSERT INTO OpcoesFiltrosLinhas (Filtro, Contador, Opcao, Parenteses1, Campo, Condicao, Valor, Parenteses2, Conjuncao) VALUES
              (10, 1, 38, NULL, 'Descricao', 6, '?', NULL, 0), (10, 2, 38, NULL, 'Data', 3, '?', NULL, 0), (10, 3, 38, NULL, 'Data', 4, '?', NULL, NULL),
              (11, 1, 62, NULL, 'CentroCusto', 6, '?', NULL, 0), (11, 2, 62, NULL, 'NumeroEmpregado', 7, '?', NULL, 0), (11, 3, 62, NULL, 'Data', 3, '?', NULL, NULL),
              (12, 1, 38, '(', 'CentroCusto', 1, '?', NULL, 1), (12, 2, 38, NULL, 'Categoria', 1, 'B''x', ')', 0), (12, 3, 38, NULL, 'Ano', 1, '?', NULL, NULL)")
    End Sub

    <Fact>
    Public Sub PromptedLinesGiveAStartOfTextAndDateLimits()
        Dim valores(6, 2) As String
        valores(1, 0) = "Obra" : valores(2, 1) = "01-05-2013" : valores(3, 0) = "31-05-2013"
        ' Condition 6 turns "Obra" into a Like with a trailing %, and conditions 3 and 4 give >=
        ' and <=. The day-first dates 01-05-2013 and 31-05-2013 come out as #2013-05-01# and
        ' #2013-05-31#.
        Assert.Equal(" Descricao Like ('Obra%') And  Data >= (#2013-05-01#) And  Data <= (#2013-05-31#)", FuncoesWeb.CriaFiltro2(10, valores, "", ""))
    End Sub

    <Fact>
    Public Sub AnEmptyPromptDropsItsLineAndKeepsItsGroup()
        Dim valores(6, 2) As String
        valores(3, 0) = "2013"
        Assert.Equal("( Categoria = ('B''x')) And  Ano = (2013)", FuncoesWeb.CriaFiltro2(12, valores))
        valores(1, 0) = "A"
        Assert.Equal("( CentroCusto = ('A') Or  Categoria = ('B''x')) And  Ano = (2013)", FuncoesWeb.CriaFiltro2(12, valores))
    End Sub

    <Fact>
    Public Sub AListEntryGivesItsCode()
        Dim valores(6) As String, strErro As String = "?"
        valores(2) = "7 - Sete"
        ' Condition 7 gives an In list, and only the code before " - " is kept. strErro starts as
        ' "?" and is cleared to "".
        Assert.Equal(" NumeroEmpregado In ('7')", FuncoesWeb.CriaFiltro(11, valores, Nothing, strErro))
        Assert.Equal("", strErro)
    End Sub

    <Fact>
    Public Sub lerFiltroGivesTheRangesOfTheLines()
        Db.Exec("INSERT INTO Pessoal (NumeroEmpregado, Nome) VALUES (9, 'Nove')")
        Dim valores(6, 2) As String
        ' The NumeroEmpregado line left blank takes the lowest and highest employee numbers, here
        ' 1 (seeded by Db.Reset) and 9.
        Assert.Equal("1;9;;;;;;;;;;;", FuncoesWeb.lerFiltro(11, valores))
        valores(1, 0) = "A" : valores(2, 0) = "3;7" : valores(3, 1) = "01-05-2013"
        ' "3;7" passes through as the range, the date goes to the third field as 2013-05-01, and
        ' CentroCusto "A" goes to the seventh field.
        Assert.Equal("3;7;2013-05-01;;;;A;;;;;;", FuncoesWeb.lerFiltro(11, valores))
    End Sub

    <Fact>
    Public Sub lerfiltroSeleccionadoGivesTheWhereAndTheYear()
        ' The whole result is semicolon-separated: the WHERE text is field 0 and the year passed
        ' in comes back in field 12.
        Dim campos As String() = FuncoesWeb.lerfiltroSeleccionado(12, "", "", "", "", "2013", "", "", "", "", "", "", "", "").Split(";"c)
        Assert.Equal("( Categoria = ('B''x')) And  Ano = (2013)", campos(0))
        Assert.Equal("2013", campos(12))
    End Sub

    <Fact>
    Public Sub TheLinesComeWithFieldOperatorAndType()
        Dim linhas As DataTable = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(FuncoesWeb.CriaSqlFiltro(12))
        ' Fields without an OpcoesCampos row show their own name and Tipo 0. Ano takes Tipo 1 from
        ' its row. Condition 1 reads as "Igual".
        Assert.Equal({"CentroCusto Igual 0", "Categoria Igual 0", "Ano Igual 1"}, linhas.Rows.Cast(Of DataRow).Select(Function(l) l("Descricao") & " " & l("DescricaoOperador") & " " & l("Tipo")))
    End Sub

    <Fact>
    Public Sub LinesAreMovedAndNumberedInOrder()
        Const ORDEM As String = "SELECT string_agg(Contador || ':' || Condicao, ',' ORDER BY Contador) FROM OpcoesFiltrosLinhas WHERE Filtro = 10"
        FuncoesWeb.actualizarOrdemFiltrosOpcoesCampos(38, 10, 3, 1)
        Assert.Equal("1:4,2:6,3:3", Db.Scalar(ORDEM))
        Db.Exec("DELETE FROM OpcoesFiltrosLinhas WHERE Filtro = 10 AND Contador = 2")
        FuncoesWeb.actualizarOrdemFiltrosOpcoesCampos(38, 10, 0, 0)
        Assert.Equal("1:4,2:3", Db.Scalar(ORDEM))
    End Sub

    <Fact>
    Public Sub TheUsersDefaultFilterIsChosen()
        ' With no saved default for the user, the filter passed in (10) comes back. Once a row for
        ' filter 12 has FiltroDefault -1, filter 12 is chosen.
        Assert.Equal(10, FuncoesWeb.FiltroFefault(10, 38))
        ' Without a session the user is employee 0.
        Db.Exec("INSERT INTO OpcoesFiltrosLinhasValores (Filtro, NumeroEmpregado, Contador, FiltroDefault) VALUES (12, 0, 1, -1)")
        Assert.Equal(12, FuncoesWeb.FiltroFefault(10, 38))
    End Sub

    <Fact>
    Public Sub FiltroContadorSetsTheFieldsEntry()
        ' The position counts from 1. Setting position 3 of "4" pads the missing entry, giving
        ' "4;;9", and position 2 of "4;7;9" is replaced by 5.
        Assert.Equal("4;;9", FuncoesWeb.FiltroContador("4", 3, 9))
        Assert.Equal("4;5;9", FuncoesWeb.FiltroContador("4;7;9", 2, 5))
    End Sub

End Class
