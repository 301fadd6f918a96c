Imports System.Linq
Imports System.Text.RegularExpressions
Imports LordaVex.DAL.OLEDB

Namespace LordaVex

    ''' <summary>The saved filters (OpcoesFiltros, lines in OpcoesFiltrosLinhas, per-user values in OpcoesFiltrosLinhasValores):
    ''' the lines whose Valor is "?" ask the user, in input slot 1 to 6 by line position.</summary>
    Partial Public Module FuncoesWeb

        ' SQL of the FixaFiltrosOperadores codes: 1 Igual, 2 Diferente, 3 Maior ou igual, 4 Menor ou igual, 5 Maior,
        ' 6 Semelhante (text starting with the value), 7 Em (a list separated by "," or ";"), 8 Menor.
        Private ReadOnly FLT_OPERADORES As String() = {"", "=", "<>", ">=", "<=", ">", "Like", "In", "<"}

        ''' <summary>SQL of the lines of filter intFiltro in order: Contador, Campo, Condicao, Valor, Parenteses1/2, Conjuncao,
        ''' the field's Descricao, Tipo (0 text, 1 number, 2 date) and LookupSql, the operator's DescricaoOperador and the
        ''' value the user gave last (ValorFiltro). Makes the user's value rows of the lines that lack one.</summary>
        Public Function CriaSqlFiltro(ByVal intFiltro As Integer) As String
            Dim lngEmpregado As Long = FltEmpregado()
            If lngEmpregado <> 0 Then FastExecNonQuery("Insert Into OpcoesFiltrosLinhasValores (Filtro, NumeroEmpregado, Contador, Campo) Select L.Filtro, ?, L.Contador, L.Campo From OpcoesFiltrosLinhas L Where L.Filtro = ? And Not Exists (Select * From OpcoesFiltrosLinhasValores V Where V.Filtro = L.Filtro And V.Contador = L.Contador And V.NumeroEmpregado = ?)", lngEmpregado, intFiltro, lngEmpregado)
            Return "SELECT OpcoesFiltrosLinhas.Contador As Contador, OpcoesFiltrosLinhas.Campo As Campo, OpcoesFiltrosLinhas.Condicao As Condicao, OpcoesFiltrosLinhas.Valor As Valor, " &
                "OpcoesFiltrosLinhas.Parenteses1 As Parenteses1, OpcoesFiltrosLinhas.Parenteses2 As Parenteses2, OpcoesFiltrosLinhas.Conjuncao As Conjuncao, " &
                "Case When OpcoesCampos.Descricao Is Null Then OpcoesFiltrosLinhas.Campo Else OpcoesCampos.Descricao End As Descricao, " &
                "Case When OpcoesCampos.Tipo Is Null Then 0 Else OpcoesCampos.Tipo End As Tipo, " &
                "Case When OpcoesCampos.LookupSQL1 Is Null Then OpcoesCampos.LookupSQL Else OpcoesCampos.LookupSQL1 End As LookupSql, " &
                "FixaFiltrosOperadores.Descricao As DescricaoOperador, OpcoesFiltrosLinhasValores.Valor As ValorFiltro " &
                "FROM ((OpcoesFiltrosLinhas LEFT JOIN OpcoesCampos ON OpcoesCampos.Opcao = OpcoesFiltrosLinhas.Opcao And OpcoesCampos.Campo = OpcoesFiltrosLinhas.Campo) " &
                "LEFT JOIN FixaFiltrosOperadores ON FixaFiltrosOperadores.Codigo = OpcoesFiltrosLinhas.Condicao) " &
                "LEFT JOIN OpcoesFiltrosLinhasValores ON OpcoesFiltrosLinhasValores.Filtro = OpcoesFiltrosLinhas.Filtro And OpcoesFiltrosLinhasValores.Contador = OpcoesFiltrosLinhas.Contador And OpcoesFiltrosLinhasValores.NumeroEmpregado = " & lngEmpregado &
                " WHERE OpcoesFiltrosLinhas.Filtro = " & intFiltro & " ORDER BY OpcoesFiltrosLinhas.Contador"
        End Function

        ''' <summary>WHERE text of filter intFiltro with the values strValores(1..6) of the input slots (see FltAvaliar).</summary>
        Public Function CriaFiltro(ByVal intFiltro As Integer, ByVal strValores() As String, ByVal strParam As String, ByRef strErro As String) As String
            Dim m(6, 1) As String
            For i As Integer = 1 To Math.Min(6, UBound(strValores)) : m(i, 0) = strValores(i) : Next
            Return FltAvaliar(intFiltro, m, strErro, New String(12) {})
        End Function

        ''' <summary>As CriaFiltro, with slot i's text value in strValores(i, 0) and its date in strValores(i, 1).</summary>
        Public Function CriaFiltro2(ByVal intFiltro As Integer, ByVal strValores(,) As String, Optional ByVal strParam As String = "", Optional ByRef strErro As String = "") As String
            Return FltAvaliar(intFiltro, FltMatriz(strValores), strErro, New String(12) {})
        End Function

        ''' <summary>The ranges filter intFiltro gives with the slot values strFiltro(i, 0) / (i, 1), as "empIni;empFim;dataIni;dataFim;
        ''' ccIni;ccFim;cc;...;ano" (13 fields, dates yyyy-MM-dd, "" where the filter sets none; without an employee line the
        ''' employee range is that of Pessoal).</summary>
        Public Function lerFiltro(ByVal intFiltro As Integer, ByRef strFiltro(,) As String) As String
            Dim reg(12) As String
            FltAvaliar(intFiltro, FltMatriz(strFiltro), "", reg)
            If reg(0) & reg(1) = "" Then
                Dim limites As DataTable = FastExecReader("Select Min(NumeroEmpregado), Max(NumeroEmpregado) From Pessoal Where NumeroEmpregado >= 1")
                reg(0) = Val(limites.Rows(0)(0) & "") : reg(1) = Val(limites.Rows(0)(1) & "")
            End If
            Return String.Join(";", reg)
        End Function

        ''' <summary>As lerFiltro from the six value/date pairs, with the WHERE text (CriaFiltro2) as field 0.</summary>
        Public Function lerfiltroSeleccionado(ByVal intFiltro As Integer, ByVal strValor1 As String, ByVal strData1 As String, ByVal strValor2 As String, ByVal strData2 As String,
                                              ByVal strValor3 As String, ByVal strData3 As String, ByVal strValor4 As String, ByVal strData4 As String, ByVal strValor5 As String,
                                              ByVal strData5 As String, ByVal strValor6 As String, ByVal strData6 As String, ByVal strParam As String) As String
            Dim valores As String() = {strValor1, strData1, strValor2, strData2, strValor3, strData3, strValor4, strData4, strValor5, strData5, strValor6, strData6}
            Dim m(6, 1) As String, reg(12) As String
            For i As Integer = 0 To 11 : m(i \ 2 + 1, i Mod 2) = valores(i) : Next
            reg(0) = FltAvaliar(intFiltro, m, "", reg)
            Return String.Join(";", reg)
        End Function

        ''' <summary>The user's default filter of option intOpcao (OpcoesFiltrosLinhasValores.FiltroDefault), else intFiltro.</summary>
        Public Function FiltroFefault(ByVal intFiltro As Integer, ByVal intOpcao As Integer) As Integer
            Dim valor As Object = FastExecScalar("Select Min(OpcoesFiltrosLinhasValores.Filtro) From OpcoesFiltrosLinhasValores Inner Join OpcoesFiltros On OpcoesFiltros.Filtro = OpcoesFiltrosLinhasValores.Filtro " &
                "Where OpcoesFiltros.Opcao = ? And OpcoesFiltros.Web <> 0 And OpcoesFiltrosLinhasValores.NumeroEmpregado = ? And OpcoesFiltrosLinhasValores.FiltroDefault <> 0", intOpcao, FltEmpregado())
            If valor Is Nothing OrElse IsDBNull(valor) Then Return intFiltro
            Return CInt(valor)
        End Function

        ''' <summary>The ";"-separated list strLista with entry intNumeroCampo (from 1) set to intContador.</summary>
        Public Function FiltroContador(ByVal strLista As String, ByVal intNumeroCampo As Integer, ByVal intContador As Integer) As String
            Dim itens As String() = Split(strLista & "", ";")
            If UBound(itens) < intNumeroCampo - 1 Then ReDim Preserve itens(intNumeroCampo - 1)
            itens(intNumeroCampo - 1) = CStr(intContador)
            Return String.Join(";", itens)
        End Function

        ''' <summary>Numbers the lines of filter intFiltro 1, 2, 3... in their order, after moving the line numbered intContadorLinha
        ''' to position intNovaPosicao when both are given; the users' value rows follow their lines.</summary>
        Public Sub actualizarOrdemFiltrosOpcoesCampos(ByVal intOpcao As Integer, ByVal intFiltro As Integer, ByVal intContadorLinha As Integer, ByVal intNovaPosicao As Integer)
            Dim contadores As New List(Of Integer)
            For Each linha As DataRow In FastExecReader("Select Contador From OpcoesFiltrosLinhas Where Filtro = ? And Opcao = ? Order By Contador", intFiltro, intOpcao).Rows
                contadores.Add(CInt(linha(0)))
            Next
            If intNovaPosicao > 0 AndAlso contadores.Remove(intContadorLinha) Then contadores.Insert(Math.Min(intNovaPosicao - 1, contadores.Count), intContadorLinha)
            FastExecNonQuery("Delete From OpcoesFiltrosLinhasValores Where Filtro = ? And Contador Not In (Select Contador From OpcoesFiltrosLinhas Where Filtro = ?)", intFiltro, intFiltro)
            ' Through negative numbers, so that no two lines share a number on the way.
            For Each intFase As Integer In {1, 2}
                For i As Integer = 0 To contadores.Count - 1
                    For Each strTabela As String In {"OpcoesFiltrosLinhas", "OpcoesFiltrosLinhasValores"}
                        FastExecNonQuery("Update " & strTabela & " Set Contador = ? Where Filtro = ? And Contador = ?", If(intFase = 1, -contadores(i) - 1, i + 1), intFiltro, If(intFase = 1, contadores(i), -contadores(i) - 1))
                    Next
                Next
            Next
        End Sub

        ' The slot values as a (6, 1) matrix: text in column 0, date in column 1.
        Private Function FltMatriz(ByVal strValores(,) As String) As String(,)
            Dim m(6, 1) As String
            For i As Integer = 1 To Math.Min(6, UBound(strValores, 1))
                For j As Integer = 0 To Math.Min(1, UBound(strValores, 2)) : m(i, j) = strValores(i, j) : Next
            Next
            Return m
        End Function

        Private Function FltEmpregado() As Long
            If HttpContext.Current Is Nothing OrElse HttpContext.Current.Session Is Nothing Then Return 0
            Return Val(HttpContext.Current.Session("NumeroEmpregado") & "")
        End Function

        ' The WHERE text of filter intFiltro: per line " Campo op (valor)" within its parentheses, joined by the line's conjunction
        ' (1 Or, else And); a "?" line takes slot i's date (Tipo 2) or text, or the other when that is empty, and is dropped when
        ' both are. Dates go as #yyyy-MM-dd#, text quoted, numbers (Tipo 1) bare; a "code - name" list entry gives its code.
        ' Keeps each slot value as the user's ValorFiltro and fills reg (lerFiltro).
        Private Function FltAvaliar(ByVal intFiltro As Integer, ByVal m(,) As String, ByRef strErro As String, ByVal reg() As String) As String
            Dim strWhere As String = "", strConjuncao As String = "", intPorAbrir As Integer, intAbertos As Integer
            strErro = ""
            Try
                Dim linhas As DataTable = FastExecReader(CriaSqlFiltro(intFiltro))
                For i As Integer = 1 To linhas.Rows.Count
                    Dim linha As DataRow = linhas.Rows(i - 1)
                    Dim strValor As String = linha("Valor") & "", intTipo As Integer = CInt(linha("Tipo"))
                    If strValor = "?" Then
                        strValor = ""
                        If i <= 6 Then
                            strValor = Trim(m(i, If(intTipo = 2, 1, 0)) & "")
                            If strValor = "" Then strValor = Trim(m(i, If(intTipo = 2, 0, 1)) & "")
                            FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set Valor = ? Where Filtro = ? And Contador = ? And NumeroEmpregado = ?", strValor, intFiltro, linha("Contador"), FltEmpregado())
                        End If
                    End If
                    Dim strCondicao As String = FltCondicao(linha("Campo") & "", CInt(Val(linha("Condicao") & "")), strValor, intTipo, reg)
                    Dim strAbre As String = linha("Parenteses1") & "", strFecha As String = linha("Parenteses2") & ""
                    Dim intFecha As Integer = strFecha.Count(Function(c) c = ")"c)
                    If strCondicao <> "" Then
                        strWhere &= If(strWhere = "", "", strConjuncao) & New String("("c, intPorAbrir) & strAbre & strCondicao & strFecha
                        intAbertos += intPorAbrir + strAbre.Count(Function(c) c = "("c) - intFecha : intPorAbrir = 0
                    Else
                        ' A dropped line's "(" waits for the next condition; its ")" cancels a waiting "(" or closes an open one, and
                        ' then its conjunction links the group to what follows.
                        intPorAbrir += strAbre.Count(Function(c) c = "("c)
                        Dim intFechar As Integer = Math.Min(Math.Max(intFecha - intPorAbrir, 0), intAbertos)
                        intPorAbrir = Math.Max(intPorAbrir - intFecha, 0) : intAbertos -= intFechar
                        strWhere &= New String(")"c, intFechar)
                        If intFechar = 0 Then Continue For
                    End If
                    strConjuncao = If(Val(linha("Conjuncao") & "") = 1, " Or ", " And ")
                Next
            Catch ex As Exception
                strErro = ex.Message
                Return ""
            End Try
            Return strWhere
        End Function

        ' One line's condition (see FltAvaliar); also puts its value in reg: NumeroEmpregado in 0/1, dates in 2/3, CentroCusto in
        ' 4/5 (and 6 for = or Semelhante), Ano in 12 - "=" sets both ends, ">"/">=" the first, "<"/"<=" the second.
        Private Function FltCondicao(ByVal strCampo As String, ByVal intOperador As Integer, ByVal strValor As String, ByVal intTipo As Integer, ByVal reg() As String) As String
            If strCampo = "" Or strValor = "" Or intOperador < 1 Or intOperador >= FLT_OPERADORES.Length Then Return ""
            If InStr(strValor, " - ") > 1 Then strValor = Trim(Left(strValor, InStr(strValor, " - ") - 1))
            Dim strOperador As String = FLT_OPERADORES(intOperador)
            Dim blnData As Boolean = Regex.IsMatch(strValor, "^\d{1,4}[-/]\d{1,2}[-/]\d{1,4}")
            Dim itens As String() = If(strOperador = "In", strValor.Split(","c, ";"c), {strValor})
            Dim sql(UBound(itens)) As String
            For k As Integer = 0 To UBound(itens)
                Dim strItem As String = Trim(itens(k))
                If blnData Then
                    sql(k) = FormataStrData(strItem, "#")
                    If sql(k) = "" Then Return ""
                ElseIf intTipo = 1 Then
                    sql(k) = Trim(Str(Val(strItem.Replace(",", "."))))
                Else
                    If strOperador = "Like" Then strItem = strItem.Replace("*", "%") & If(strItem.Contains("%") Or strItem.Contains("*"), "", "%")
                    sql(k) = "'" & strItem.Replace("'", "''") & "'"
                End If
            Next
            Dim intPar As Integer = -1
            If strCampo.EndsWith("NumeroEmpregado") Then
                intPar = 0
            ElseIf blnData Then
                intPar = 2 : itens = itens.Select(Function(s) FormataStrData(Trim(s), "")).ToArray()
            ElseIf strCampo.EndsWith("CentroCusto") Then
                intPar = 4 : If strOperador = "=" Or strOperador = "Like" Then reg(6) = strValor
            ElseIf strCampo.EndsWith("Ano") Then
                reg(12) = strValor
            End If
            If intPar >= 0 AndAlso strOperador <> "<>" AndAlso strOperador <> "Like" Then
                If Not strOperador.StartsWith("<") Then reg(intPar) = Trim(itens(0))
                If Not strOperador.StartsWith(">") Then reg(intPar + 1) = Trim(itens(UBound(itens)))
            End If
            Return " " & strCampo & " " & strOperador & " (" & String.Join(",", sql) & ")"
        End Function

    End Module

End Namespace
